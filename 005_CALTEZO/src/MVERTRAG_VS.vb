' Holds one row of the table MVERTRAG_VS, identified by the pair MVVvertragsnr and MVVmonat, and
' moves it to and from the database through OleDb commands on the shared connection gCnn. Every
' database method first builds the quoted month text in the instance field xDate and then uses it
' in its WHERE clause, so that field is rewritten on every call. Read_MVERTRAG_VS fills a fresh
' instance from the stored row. Update_MVERTRAG_VS reads the stored row first and lets CheckAEDA
' compare change stamps before it writes, while the narrower updates touch only one or two
' columns. Insert and the full update pass the record through Replace_Az before building their
' SQL. The underscore-prefixed properties carry values that none of these statements read or
' write.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Each instance both carries data and runs the database methods. The methods work on the record
''' passed as argument, so any instance can serve as the caller.
''' </summary>
Public Class MVERTRAG_VS : Implements System.ICloneable
    ''' <summary>
    ''' These fields back the persisted columns, one per column of MVERTRAG_VS. Read_MVERTRAG_VS
    ''' fills them, and the insert and update statements write them.
    ''' </summary>
    Private mMVVvertragsnr As Long
    Private mMVVmonat As Date
    Private mMVVnetto1 As Decimal
    Private mMVVbrutto1 As Decimal
    Private mMVVnetto2 As Decimal
    Private mMVVbrutto2 As Decimal
    Private mMVVbruttoG As Decimal
    Private mMVVbezahlt As Decimal
    Private mMVVhonorar As Decimal
    Private mMVVhonorarMwst As Decimal
    Private mMVVbelegaus As String
    Private mMVVbemerkung As String
    Private mMVVausbuchkz As Long
    Private mMVVaeda As Date
    Private mMVVaeuser As String
    Private mMVVerda As Date
    Private mMVVeruser As String
    ''' <summary>
    ''' The m_MVK, m_MVZ, m_AD and m_PJ fields are exposed only through their underscore-prefixed
    ''' properties. No SQL in this class selects or stores them.
    ''' </summary>
    Private m_MVKprojektnr As String
    Private m_MVKtops As String
    Private m_MVKmietfaelligkeit As Long
    Private m_MVKzahlref As String
    Private m_MVKstrom As Decimal

    Private m_MVZdatum As Date
    Private m_ADsube As String
    Private m_ADsube2 As String
    Private m_ADsube3 As String
    Private m_ADsube4 As String
    Private m_PJname As String
    Private m_PJkurzzeichen As String
    Private m_PJland As String
    Private m_PJbereich As String
    ''' <summary>
    ''' Holds the single-quoted short-date text of MVVmonat, which is spliced into WHERE clauses.
    ''' Its format follows the current culture, so it must match how the database parses date
    ''' literals for the WHERE clause to find the row.
    ''' </summary>
    Dim xDate As String
    Private mMVVmahnkz As Long

    Dim m_AD1email As String
    Dim m_AD2email As String
    Dim m_AD3email As String
    Dim m_AD4email As String
    Dim m_AD1kontoDeb As String

    ''' <summary>
    ''' MemberwiseClone gives an independent copy here because every field is a Long, Date, Decimal
    ''' or String. Changing the copy's properties therefore never alters the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Return Me.MemberwiseClone()

    End Function

    ''' <summary>
    ''' Removes the row with the argument's key from MVERTRAG_VS, then the rows with the same key
    ''' from MVERTRAG_VST, using its columns MVSvertragsnr and MVSmonat. The Boolean outcome is
    ''' returned through the String return type, so callers receive "True" or "False".
    ''' </summary>
    Public Function Delete_MVERTRAG_VS(ByVal mMVERTRAG_VS As MVERTRAG_VS) As String
        ' Any runtime error jumps to xError, which shows a message box with the error number and
        ' text and returns False.
        On Error GoTo xError

        xDate = "'" & mMVERTRAG_VS.MVVmonat.ToShortDateString & "'"

' The labels are markers only, and control falls straight through them in order.
Delete:
        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand("DELETE FROM MVERTRAG_VS WHERE MVVvertragsnr = " & mMVERTRAG_VS.MVVvertragsnr & " AND MVVmonat = " & xDate, gCnn)
        ' OleCommand executes the command and reports success. On False the method returns at
        ' once, so MVERTRAG_VST is left untouched.
        If GCON.syFunktionen.OleCommand(cmd, "MVERTRAG_VS") = False Then
            Return False
        End If

DeleteSt:
        ' Runs only after the main row was deleted. If this second delete fails, the first one has
        ' already been executed and is not undone here.
        cmd = New OleDb.OleDbCommand("DELETE FROM MVERTRAG_VST WHERE MVSvertragsnr = " & mMVERTRAG_VS.MVVvertragsnr & " AND MVSmonat = " & xDate, gCnn)
        If GCON.syFunktionen.OleCommand(cmd, "MVERTRAG_VS") = False Then
            Return False
        End If

DeleteX:

        Return True

xError:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_MVERTRAG_VS")
        Return False


    End Function

    ''' <summary>
    ''' Rewrites every persisted column of the row that matches the argument's key. It first reads
    ''' the stored row and passes the stored MVVaeda together with the argument's MVVaeda to
    ''' CheckAEDA. When that check returns False, nothing is written.
    ''' </summary>
    Public Function Update_MVERTRAG_VS(ByVal mMVERTRAG_VS As MVERTRAG_VS) As String

        Dim MVERTRAG_VS As New MVERTRAG_VS
        Dim cmd As OleDb.OleDbCommand

        On Error GoTo xError

        ' xDate is built before the read below. The read runs on another instance, so it does not
        ' overwrite this instance's xDate.
        xDate = "'" & mMVERTRAG_VS.MVVmonat.ToShortDateString & "'"

        ' If no row matches, Read_MVERTRAG_VS returns Nothing. The field access in the next
        ' statement then raises an error, which On Error routes to xError, so the method returns
        ' False after a message box.
        MVERTRAG_VS = MVERTRAG_VS.Read_MVERTRAG_VS(mMVERTRAG_VS.MVVvertragsnr, mMVERTRAG_VS.MVVmonat)

CheckAEDA:
        ' The private field of the other instance is readable directly because both objects have
        ' the same class.
        If CheckAEDA(MVERTRAG_VS.mMVVaeda, mMVERTRAG_VS.MVVaeda) = False Then
            Return False
        End If

        ' Replace_Az changes the argument object itself, turning double quotes into single quotes
        ' in its four text fields before the SQL is built. Its return value is therefore not
        ' needed.
        Replace_Az(mMVERTRAG_VS)

Update:
        ' Numbers, dates and flags are spliced into the text between gAZ delimiters, with decimals
        ' formatted by StrFld. The three free-text columns use ? placeholders instead. MVVaeda and
        ' MVVaeuser are restamped with Now and gWinUser whatever the argument holds, while MVVerda
        ' is written back from the argument.
        Dim CommandStr As String = "UPDATE MVERTRAG_VS set MVVvertragsnr = " & gAZ & mMVERTRAG_VS.MVVvertragsnr & gAZ _
          & ", MVVmonat = " & gAZ & mMVERTRAG_VS.MVVmonat & gAZ _
          & ", MVVnetto1 = " & gAZ & StrFld(mMVERTRAG_VS.MVVnetto1) & gAZ _
           & ", MVVbrutto1 = " & gAZ & StrFld(mMVERTRAG_VS.MVVbrutto1) & gAZ _
          & ", MVVnetto2 = " & gAZ & StrFld(mMVERTRAG_VS.MVVnetto2) & gAZ _
           & ", MVVbrutto2 = " & gAZ & StrFld(mMVERTRAG_VS.MVVbrutto2) & gAZ _
           & ", MVVbruttoG = " & gAZ & StrFld(mMVERTRAG_VS.MVVbruttoG) & gAZ _
          & ", MVVbezahlt = " & gAZ & StrFld(mMVERTRAG_VS.MVVbezahlt) & gAZ _
          & ", MVVhonorar = " & gAZ & StrFld(mMVERTRAG_VS.MVVhonorar) & gAZ _
          & ", MVVhonorarMwst = " & gAZ & StrFld(mMVERTRAG_VS.MVVhonorarMwst) & gAZ _
        & ", MVVbelegaus = ?" _
          & ", MVVbemerkung = ?" _
          & ", MVVausbuchkz = " & gAZ & mMVERTRAG_VS.MVVausbuchkz & gAZ _
         & ", MVVmahnkz = " & gAZ & mMVERTRAG_VS.MVVmahnkz & gAZ _
         & ", MVVaeda = " & gAZ & Now & gAZ _
          & ", MVVaeuser = " & gAZ & gWinUser & gAZ _
           & ", MVVerda = " & gAZ & mMVERTRAG_VS.MVVerda & gAZ _
          & ", MVVeruser = ?" _
          & "  WHERE MVVvertragsnr = " & mMVERTRAG_VS.MVVvertragsnr & " AND MVVmonat = " & xDate

        cmd = New OleDb.OleDbCommand(CommandStr, gCnn)
        ' OleDb binds ? placeholders by position, so these three calls must stay in the order
        ' MVVbelegaus, MVVbemerkung, MVVeruser in which the placeholders appear. A Nothing string
        ' is sent as an empty string so that every placeholder receives a value.
        cmd.Parameters.AddWithValue("?", If(mMVERTRAG_VS.MVVbelegaus, String.Empty))
        cmd.Parameters.AddWithValue("?", If(mMVERTRAG_VS.MVVbemerkung, String.Empty))
        cmd.Parameters.AddWithValue("?", If(mMVERTRAG_VS.MVVeruser, String.Empty))
        If GCON.syFunktionen.OleCommand(cmd, "MVERTRAG_VS") = False Then
            Return False
        End If

UpdateX:
        Return True

xError:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MVERTRAG_VS")
        Return False

    End Function

    ''' <summary>
    ''' Writes only MVVbezahlt, plus the change stamp MVVaeda = Now and MVVaeuser = gWinUser, for
    ''' the argument's key. It skips both the CheckAEDA comparison and the Replace_Az step that the
    ''' full update performs.
    ''' </summary>
    Public Function Update_MVERTRAG_VS_bezahlt(ByVal mMVERTRAG_VS As MVERTRAG_VS) As String

        Dim MVERTRAG_VS As New MVERTRAG_VS
        Dim cmd As OleDb.OleDbCommand

        On Error GoTo xError

        xDate = "'" & mMVERTRAG_VS.MVVmonat.ToShortDateString & "'"

BelegAusUpdate:

        Dim CommandStr As String = "UPDATE MVERTRAG_VS set MVVbezahlt = " & gAZ & StrFld(mMVERTRAG_VS.MVVbezahlt) & gAZ _
         & ", MVVaeda = " & gAZ & Now & gAZ _
         & ", MVVaeuser = " & gAZ & gWinUser & gAZ _
         & "  WHERE MVVvertragsnr = " & mMVERTRAG_VS.MVVvertragsnr & " AND MVVmonat = " & xDate

        cmd = New OleDb.OleDbCommand(CommandStr, gCnn)
        If GCON.syFunktionen.OleCommand(cmd, "MVERTRAG_VS") = False Then
            Return False
        End If

UpdateX:
        Return True

xError:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MVERTRAG_VS_bezahlt")
        Return False

    End Function

    ''' <summary>
    ''' Writes only MVVmahnkz for the argument's key. Unlike the other updates, it leaves MVVaeda
    ''' and MVVaeuser as they are, so this change does not move the stamp that CheckAEDA compares.
    ''' </summary>
    Public Function Update_MVERTRAG_VS_mahnkz(ByVal mMVERTRAG_VS As MVERTRAG_VS) As String

        Dim MVERTRAG_VS As New MVERTRAG_VS
        Dim cmd As OleDb.OleDbCommand

        On Error GoTo xError

        xDate = "'" & mMVERTRAG_VS.MVVmonat.ToShortDateString & "'"

BelegAusUpdate:

        Dim CommandStr As String = "UPDATE MVERTRAG_VS set MVVmahnkz = " & gAZ & mMVERTRAG_VS.MVVmahnkz & gAZ _
         & "  WHERE MVVvertragsnr = " & mMVERTRAG_VS.MVVvertragsnr & " AND MVVmonat = " & xDate

        cmd = New OleDb.OleDbCommand(CommandStr, gCnn)
        If GCON.syFunktionen.OleCommand(cmd, "MVERTRAG_VS") = False Then
            Return False
        End If

UpdateX:
        Return True

xError:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MVERTRAG_VS_mahnkz")
        Return False

    End Function

    ''' <summary>
    ''' Writes MVVbelegaus and MVVbemerkung through positional parameters, plus the change stamp.
    ''' Replace_Az is not called here, so double quotes in these two texts are stored as given.
    ''' </summary>
    Public Function Update_MVERTRAG_VS_BelegAus(ByVal mMVERTRAG_VS As MVERTRAG_VS) As String

        Dim MVERTRAG_VS As New MVERTRAG_VS
        Dim cmd As OleDb.OleDbCommand

        On Error GoTo xError

        xDate = "'" & mMVERTRAG_VS.MVVmonat.ToShortDateString & "'"

BelegAusUpdate:

        Dim CommandStr As String = "UPDATE MVERTRAG_VS set MVVbelegaus = ?" _
          & ", MVVbemerkung = ?" _
         & ", MVVaeda = " & gAZ & Now & gAZ _
         & ", MVVaeuser = " & gAZ & gWinUser & gAZ _
         & "  WHERE MVVvertragsnr = " & mMVERTRAG_VS.MVVvertragsnr & " AND MVVmonat = " & xDate

        cmd = New OleDb.OleDbCommand(CommandStr, gCnn)
        ' Parameter order must match placeholder order: MVVbelegaus first, then MVVbemerkung.
        cmd.Parameters.AddWithValue("?", If(mMVERTRAG_VS.MVVbelegaus, String.Empty))
        cmd.Parameters.AddWithValue("?", If(mMVERTRAG_VS.MVVbemerkung, String.Empty))
        If GCON.syFunktionen.OleCommand(cmd, "MVERTRAG_VS") = False Then
            Return False
        End If

UpdateX:
        Return True

xError:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MVERTRAG_VS_BelegAus")
        Return False

    End Function

    ''' <summary>
    ''' Adds a new row built from the argument. MVVaeda and MVVerda both receive Now, and MVVaeuser
    ''' and MVVeruser both receive gWinUser, so the argument's stamp fields are ignored. Only
    ''' MVVbelegaus and MVVbemerkung go through parameters.
    ''' </summary>
    Public Function Insert_MVERTRAG_VS(ByVal mMVERTRAG_VS As MVERTRAG_VS) As String
        On Error GoTo xError

        Replace_Az(mMVERTRAG_VS)

Insert:
        Dim CommandStr As String = "INSERT INTO MVERTRAG_VS (MVVvertragsnr, MVVmonat, MVVnetto1, MVVbrutto1" _
         & ", MVVnetto2, MVVbrutto2, MVVbruttoG, MVVbezahlt, MVVhonorar, MVVhonorarMwst" _
          & ", MVVbelegaus, MVVbemerkung, MVVausbuchkz, MVVmahnkz, MVVaeda, MVVaeuser, MVVerda, MVVeruser) VALUES (" _
          & gAZ & mMVERTRAG_VS.MVVvertragsnr & gAZ & ", " _
          & gAZ & mMVERTRAG_VS.MVVmonat & gAZ & ", " _
          & gAZ & StrFld(mMVERTRAG_VS.MVVnetto1) & gAZ & ", " _
          & gAZ & StrFld(mMVERTRAG_VS.MVVbrutto1) & gAZ & ", " _
          & gAZ & StrFld(mMVERTRAG_VS.MVVnetto2) & gAZ & ", " _
          & gAZ & StrFld(mMVERTRAG_VS.MVVbrutto2) & gAZ & ", " _
          & gAZ & StrFld(mMVERTRAG_VS.MVVbruttoG) & gAZ & ", " _
          & gAZ & StrFld(mMVERTRAG_VS.MVVbezahlt) & gAZ & ", " _
          & gAZ & StrFld(mMVERTRAG_VS.MVVhonorar) & gAZ & ", " _
          & gAZ & StrFld(mMVERTRAG_VS.MVVhonorarMwst) & gAZ & ", " _
           & "?, " _
          & "?, " _
          & gAZ & mMVERTRAG_VS.MVVausbuchkz & gAZ & ", " _
          & gAZ & mMVERTRAG_VS.MVVmahnkz & gAZ & ", " _
          & gAZ & Now & gAZ & ", " _
          & gAZ & gWinUser & gAZ & ", " _
           & gAZ & Now & gAZ & ", " _
          & gAZ & gWinUser & gAZ & ")"

        Dim cmd As New OleDb.OleDbCommand(CommandStr, gCnn)
        cmd.Parameters.AddWithValue("?", If(mMVERTRAG_VS.MVVbelegaus, String.Empty))
        cmd.Parameters.AddWithValue("?", If(mMVERTRAG_VS.MVVbemerkung, String.Empty))
        ' Executes directly rather than through OleCommand, so any database failure raises an
        ' error and lands in xError.
        cmd.ExecuteNonQuery()

InsertX:
        Return True

xError:
        ' When DupKeyError recognises a duplicate-key failure from the error text, the error is
        ' only written to the trace and the method returns False with no message box. Every other
        ' error shows a message box as well as being traced.
        If GCON.syFunktionen.DupKeyError(Err.Description) Then
            Trace.WriteLine(Err.Description)
            Return False
        End If

        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert MVERTRAG_VS")
        Trace.WriteLine(Err.Description)
        Return False
    End Function
    ''' <summary>
    ''' Loads the row for the given key into a new instance and returns it. It returns Nothing when
    ''' no row matches or when an error occurs, and only the error case shows a message box. Only
    ''' the first row delivered by the reader is used.
    ''' </summary>
    Public Function Read_MVERTRAG_VS(ByVal nMVVvertragsnr As Long, ByVal nMVVmonat As Date) As MVERTRAG_VS
        Dim MVERTRAG_VS As New MVERTRAG_VS
        On Error GoTo xError

        xDate = "'" & nMVVmonat.ToShortDateString & "'"

SelectCMD:
        Dim SelectStr As String = ("SELECT * FROM MVERTRAG_VS WHERE MVVvertragsnr = " & nMVVvertragsnr & " AND MVVmonat = " & xDate)

        Dim cmd As New OleDb.OleDbCommand(SelectStr, gCnn)
        Dim sdr As OleDb.OleDbDataReader
        sdr = cmd.ExecuteReader()
        ' HasRows below tells whether the query produced any row at all. The values are taken from
        ' the row this Read call moved to.
        sdr.Read()

        If sdr.HasRows Then

            ' CheckDBNull turns each column value into the requested type, taking care of database
            ' nulls, before it is assigned to the property.
            MVERTRAG_VS.MVVvertragsnr = CheckDBNull(sdr.Item("MVVvertragsnr"), enumObjectType.TypeLong)
            MVERTRAG_VS.MVVmonat = CheckDBNull(sdr.Item("MVVmonat"), enumObjectType.TypeDate)
            MVERTRAG_VS.MVVnetto1 = CheckDBNull(sdr.Item("MVVnetto1"), enumObjectType.TypeDecimal)
            MVERTRAG_VS.MVVbrutto1 = CheckDBNull(sdr.Item("MVVbrutto1"), enumObjectType.TypeDecimal)
            MVERTRAG_VS.MVVnetto2 = CheckDBNull(sdr.Item("MVVnetto2"), enumObjectType.TypeDecimal)
            MVERTRAG_VS.MVVbrutto2 = CheckDBNull(sdr.Item("MVVbrutto2"), enumObjectType.TypeDecimal)
            MVERTRAG_VS.MVVbruttoG = CheckDBNull(sdr.Item("MVVbruttoG"), enumObjectType.TypeDecimal)
            MVERTRAG_VS.MVVbezahlt = CheckDBNull(sdr.Item("MVVbezahlt"), enumObjectType.TypeDecimal)
            MVERTRAG_VS.MVVhonorar = CheckDBNull(sdr.Item("MVVhonorar"), enumObjectType.TypeDecimal)
            MVERTRAG_VS.MVVhonorarMwst = CheckDBNull(sdr.Item("MVVhonorarMwst"), enumObjectType.TypeDecimal)
            MVERTRAG_VS.MVVbelegaus = CheckDBNull(sdr.Item("MVVbelegaus"), enumObjectType.TypeString)
            MVERTRAG_VS.MVVbemerkung = CheckDBNull(sdr.Item("MVVbemerkung"), enumObjectType.TypeString)
            MVERTRAG_VS.MVVausbuchkz = CheckDBNull(sdr.Item("MVVausbuchkz"), enumObjectType.TypeLong)
            MVERTRAG_VS.MVVmahnkz = CheckDBNull(sdr.Item("MVVmahnkz"), enumObjectType.TypeLong)
            MVERTRAG_VS.MVVaeda = CheckDBNull(sdr.Item("MVVaeda"), enumObjectType.TypeDate)
            MVERTRAG_VS.MVVaeuser = CheckDBNull(sdr.Item("MVVaeuser"), enumObjectType.TypeString)
            MVERTRAG_VS.MVVerda = CheckDBNull(sdr.Item("MVVerda"), enumObjectType.TypeDate)
            MVERTRAG_VS.MVVeruser = CheckDBNull(sdr.Item("MVVeruser"), enumObjectType.TypeString)

        Else
            ' With no matching row, the freshly created instance is dropped and Nothing is
            ' returned. Callers such as Update_MVERTRAG_VS must be ready for that.
            MVERTRAG_VS = Nothing
        End If

        sdr.Close()

ReadExit:
        Return MVERTRAG_VS

xError:
        ' sdr is still Nothing when the error happens before ExecuteReader returns, hence the
        ' check before closing.
        If sdr IsNot Nothing AndAlso Not sdr.IsClosed Then sdr.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_MVERTRAG_VS")
        Return Nothing
    End Function
    ''' <summary>
    ''' Replaces each double quote with a single quote in MVVbelegaus, MVVbemerkung, MVVaeuser and
    ''' MVVeruser. The parameter holds an object reference, so the caller's object is changed in
    ''' place and the returned reference points to that same object.
    ''' </summary>
    Private Function Replace_Az(ByVal mMVERTRAG_VS) As MVERTRAG_VS
        mMVERTRAG_VS.MVVbelegaus = Replace(mMVERTRAG_VS.MVVbelegaus, """", "'")
        mMVERTRAG_VS.MVVbemerkung = Replace(mMVERTRAG_VS.MVVbemerkung, """", "'")
        mMVERTRAG_VS.MVVaeuser = Replace(mMVERTRAG_VS.MVVaeuser, """", "'")
        mMVERTRAG_VS.MVVeruser = Replace(mMVERTRAG_VS.MVVeruser, """", "'")
        Return mMVERTRAG_VS
    End Function
    ''' <summary>
    ''' MVVvertragsnr and MVVmonat together form the key used by every WHERE clause and by the read.
    ''' </summary>
    Public Property MVVvertragsnr() As Long
        Get
            MVVvertragsnr = mMVVvertragsnr
        End Get
        Set(ByVal Value As Long)
            mMVVvertragsnr = Value
        End Set
    End Property
    ''' <summary>
    ''' Only the date part reaches the WHERE clauses, through ToShortDateString. The insert and the
    ''' full update write the whole value between gAZ delimiters.
    ''' </summary>
    Public Property MVVmonat() As Date
        Get
            MVVmonat = mMVVmonat
        End Get
        Set(ByVal Value As Date)
            mMVVmonat = Value
        End Set
    End Property
    Public Property MVVnetto1() As Decimal
        Get
            MVVnetto1 = mMVVnetto1
        End Get
        Set(ByVal Value As Decimal)
            mMVVnetto1 = Value
        End Set
    End Property
    Public Property MVVbrutto1() As Decimal
        Get
            MVVbrutto1 = mMVVbrutto1
        End Get
        Set(ByVal Value As Decimal)
            mMVVbrutto1 = Value
        End Set
    End Property
    Public Property MVVnetto2() As Decimal
        Get
            MVVnetto2 = mMVVnetto2
        End Get
        Set(ByVal Value As Decimal)
            mMVVnetto2 = Value
        End Set
    End Property
    Public Property MVVbrutto2() As Decimal
        Get
            MVVbrutto2 = mMVVbrutto2
        End Get
        Set(ByVal Value As Decimal)
            mMVVbrutto2 = Value
        End Set
    End Property
    Public Property MVVbruttoG() As Decimal
        Get
            MVVbruttoG = mMVVbruttoG
        End Get
        Set(ByVal Value As Decimal)
            mMVVbruttoG = Value
        End Set
    End Property
    ''' <summary>
    ''' Also written on its own by Update_MVERTRAG_VS_bezahlt.
    ''' </summary>
    Public Property MVVbezahlt() As Decimal
        Get
            MVVbezahlt = mMVVbezahlt
        End Get
        Set(ByVal Value As Decimal)
            mMVVbezahlt = Value
        End Set
    End Property
    Public Property MVVhonorar() As Decimal
        Get
            MVVhonorar = mMVVhonorar
        End Get
        Set(ByVal Value As Decimal)
            mMVVhonorar = Value
        End Set
    End Property
    Public Property MVVhonorarMwst() As Decimal
        Get
            MVVhonorarMwst = mMVVhonorarMwst
        End Get
        Set(ByVal Value As Decimal)
            mMVVhonorarMwst = Value
        End Set
    End Property
    Public Property MVVbelegaus() As String
        Get
            MVVbelegaus = mMVVbelegaus
        End Get
        Set(ByVal Value As String)
            mMVVbelegaus = Value
        End Set
    End Property
    Public Property MVVbemerkung() As String
        Get
            MVVbemerkung = mMVVbemerkung
        End Get
        Set(ByVal Value As String)
            mMVVbemerkung = Value
        End Set
    End Property
    Public Property MVVausbuchkz() As Long
        Get
            MVVausbuchkz = mMVVausbuchkz
        End Get
        Set(ByVal Value As Long)
            mMVVausbuchkz = Value
        End Set
    End Property
    ''' <summary>
    ''' CheckAEDA compares this value in Update_MVERTRAG_VS, and every update except
    ''' Update_MVERTRAG_VS_mahnkz restamps the stored row with Now. After such an update the
    ''' in-memory value no longer matches the row until the row is read again.
    ''' </summary>
    Public Property MVVaeda() As Date
        Get
            MVVaeda = mMVVaeda
        End Get
        Set(ByVal Value As Date)
            mMVVaeda = Value
        End Set
    End Property
    Public Property MVVaeuser() As String
        Get
            MVVaeuser = mMVVaeuser
        End Get
        Set(ByVal Value As String)
            mMVVaeuser = Value
        End Set
    End Property
    ''' <summary>
    ''' Only the insert sets this to Now. The full update writes the argument's value back, so the
    ''' argument must hold the value read from the row to keep the stored one unchanged.
    ''' </summary>
    Public Property MVVerda() As Date
        Get
            MVVerda = mMVVerda
        End Get
        Set(ByVal Value As Date)
            mMVVerda = Value
        End Set
    End Property
    Public Property MVVeruser() As String
        Get
            MVVeruser = mMVVeruser
        End Get
        Set(ByVal Value As String)
            mMVVeruser = Value
        End Set
    End Property


    ''' <summary>
    ''' Written by the insert and the full update, and on its own by Update_MVERTRAG_VS_mahnkz.
    ''' </summary>
    Public Property MVVmahnkz() As Long
        Get
            MVVmahnkz = mMVVmahnkz
        End Get
        Set(ByVal Value As Long)
            mMVVmahnkz = Value
        End Set
    End Property

    ''' <summary>
    ''' The underscore-prefixed properties from here on wrap fields that no SQL in this class reads
    ''' or writes. Clone copies them, but on an instance returned by Read_MVERTRAG_VS they keep
    ''' their default values.
    ''' </summary>
    Public Property _MVKprojektnr() As Long
        Get
            _MVKprojektnr = m_MVKprojektnr
        End Get
        Set(ByVal Value As Long)
            m_MVKprojektnr = Value
        End Set
    End Property

    Public Property _MVKtops() As String
        Get
            _MVKtops = m_MVKtops
        End Get
        Set(ByVal Value As String)
            m_MVKtops = Value
        End Set
    End Property

    Public Property _MVKmietfaelligkeit() As Long
        Get
            _MVKmietfaelligkeit = m_MVKmietfaelligkeit
        End Get
        Set(ByVal Value As Long)
            m_MVKmietfaelligkeit = Value
        End Set
    End Property

    Public Property _MVKzahlref() As String
        Get
            _MVKzahlref = m_MVKzahlref
        End Get
        Set(ByVal Value As String)
            m_MVKzahlref = Value
        End Set
    End Property


    Public Property _MVKstrom() As Decimal
        Get
            _MVKstrom = m_MVKstrom
        End Get
        Set(ByVal Value As Decimal)
            m_MVKstrom = Value
        End Set
    End Property


    Public Property _MVZdatum() As Date
        Get
            _MVZdatum = m_MVZdatum
        End Get
        Set(ByVal Value As Date)
            m_MVZdatum = Value
        End Set
    End Property

    Public Property _ADsube() As String
        Get
            _ADsube = m_ADsube
        End Get
        Set(ByVal Value As String)
            m_ADsube = Value
        End Set
    End Property

    Public Property _ADsube2() As String
        Get
            _ADsube2 = m_ADsube2
        End Get
        Set(ByVal Value As String)
            m_ADsube2 = Value
        End Set
    End Property

    Public Property _ADsube3() As String
        Get
            _ADsube3 = m_ADsube3
        End Get
        Set(ByVal Value As String)
            m_ADsube3 = Value
        End Set
    End Property

    Public Property _ADsube4() As String
        Get
            _ADsube4 = m_ADsube4
        End Get
        Set(ByVal Value As String)
            m_ADsube4 = Value
        End Set
    End Property


    ''' <summary>
    ''' These address-related values travel only with the object and are never stored by this
    ''' class's statements.
    ''' </summary>
    Public Property _AD1email() As String
        Get
            _AD1email = m_AD1email
        End Get
        Set(ByVal Value As String)
            m_AD1email = Value
        End Set
    End Property

    Public Property _AD2email() As String
        Get
            _AD2email = m_AD2email
        End Get
        Set(ByVal Value As String)
            m_AD2email = Value
        End Set
    End Property

    Public Property _AD3email() As String
        Get
            _AD3email = m_AD3email
        End Get
        Set(ByVal Value As String)
            m_AD3email = Value
        End Set
    End Property

    Public Property _AD4email() As String
        Get
            _AD4email = m_AD4email
        End Get
        Set(ByVal Value As String)
            m_AD4email = Value
        End Set
    End Property

    Public Property _AD1kontoDeb() As String
        Get
            _AD1kontoDeb = m_AD1kontoDeb
        End Get
        Set(ByVal Value As String)
            m_AD1kontoDeb = Value
        End Set
    End Property


    ''' <summary>
    ''' These project-related values are likewise only carried by the object and never stored by
    ''' this class's statements.
    ''' </summary>
    Public Property _PJname() As String
        Get
            _PJname = m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property

    Public Property _PJkurzzeichen() As String
        Get
            _PJkurzzeichen = m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property

    Public Property _PJland() As String
        Get
            _PJland = m_PJland
        End Get
        Set(ByVal Value As String)
            m_PJland = Value
        End Set
    End Property

    Public Property _PJbereich() As String
        Get
            _PJbereich = m_PJbereich
        End Get
        Set(ByVal Value As String)
            m_PJbereich = Value
        End Set
    End Property


End Class
