' Maps one row of the MVERTRAG_TOP table, identified by contract number plus unit number, onto an
' object, and reads, inserts, updates and deletes that row over the shared OLE DB connection gCnn.
' The CRUD methods work on the instance passed in or returned, not on the instance they are called
' on. Update first calls Read_MVERTRAG_TOP to compare the stored change stamp with the caller's.
' Numbers and dates are spliced into the SQL text between gAZ, while most free-text columns go
' through positional ? parameters. Runtime errors are caught by On Error handlers, which show a
' message box and return False or Nothing instead of throwing.
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class MVERTRAG_TOP

    ''' <summary>
    ''' mMVTvertragsnr and mMVTeinheitennr together form the key in every WHERE clause of this
    ''' class. The contract number is written into the SQL text as a plain number; the unit number
    ''' is bound as a parameter.
    ''' </summary>
    Private mMVTvertragsnr As Long
    Private mMVTprojektnr As Long
    Private mMVTeinheitennr As String
    Private mMVTbezeichnung As String
    ''' <summary>
    ''' The plain, suffix-A and suffix-2 date and amount groups are stored and loaded exactly as
    ''' given. No method here derives one amount from another, so nothing in this class keeps net,
    ''' tax and gross consistent.
    ''' </summary>
    Private mMVTdatum As Date
    Private mMVTnetto As Decimal
    Private mMVTnettoA As Decimal
    Private mMVTmwstproz As Decimal
    Private mMVTmwst As Decimal
    Private mMVTmwstA As Decimal
    Private mMVTbrutto As Decimal
    Private mMVTbruttoA As Decimal
    Private mMVTdatum2 As Date
    Private mMVTnetto2 As Decimal
    Private mMVTnetto2A As Decimal
    Private mMVTmwstproz2 As Decimal
    Private mMVTmwst2 As Decimal
    Private mMVTmwst2A As Decimal
    Private mMVTbrutto2 As Decimal
    Private mMVTbrutto2A As Decimal
    ''' <summary>
    ''' mMVTstatus is written on insert and loaded on read, but it is absent from the UPDATE column
    ''' list, so Update never changes the stored status.
    ''' </summary>
    Private mMVTstatus As String
    ''' <summary>
    ''' Before every insert or update, any value other than "*" is replaced by a single space.
    ''' </summary>
    Private mMVTloek As String
    ''' <summary>
    ''' On insert, both stamps in the database come from Now() and gWinUser. On update, only the
    ''' change stamp does, while MVTerda and MVTeruser are written back from the object.
    ''' </summary>
    Private mMVTaeda As Date
    Private mMVTaeuser As String
    Private mMVTerda As Date
    Private mMVTeruser As String

    ''' <summary>
    ''' These fields are not columns of this table, and no method in this class fills or saves them.
    ''' </summary>
    Private m_PJname As String
    Private m_PJkurzzeichen As String

    Private m_TOPeinheitenart As String
    Private m_TOPparifizierung As String
    Private m_TOPgeschoss As String
    Private m_TOPeinheitenart3 As String
    Private m_TOPeinheitenart4 As String
    Private m_TOPeinheitenart5 As String
    Private m_TOPvkadnr As Long
    Private m_TOPvkadnr2 As Long
    ''' <summary>
    ''' mMVTbkindex is persisted and loaded like the other MVT fields, even though it is declared
    ''' after the display fields.
    ''' </summary>
    Private mMVTbkindex As String


#Region "MVERTRAG_TOP CRUD"

    ''' <summary>
    ''' Removes the row matching the passed object's contract and unit numbers. Returns True when
    ''' OleCommand reports success. A unit number of Nothing is compared as an empty string.
    ''' </summary>
    Public Function Delete_MVERTRAG_TOP(ByVal mMVERTRAG_TOP As MVERTRAG_TOP) As Boolean
        On Error GoTo Err_Delete_MVERTRAG_TOP
        Dim mSQL As String
        Dim mccmd As OleDbCommand

        ' The contract number is a Long, so concatenating it yields a bare numeric literal; the
        ' text key goes through the single ? placeholder.
        mSQL = "DELETE FROM MVERTRAG_TOP WHERE MVTvertragsnr = " & mMVERTRAG_TOP.MVTvertragsnr & " AND MVTeinheitennr = ?"

        mccmd = New OleDbCommand(mSQL, gCnn)
        ' OLE DB binds ? placeholders by position, not by name, so the "@" name here is only a
        ' label.
        mccmd.Parameters.AddWithValue("@MVTeinheitennr", If(mMVERTRAG_TOP.MVTeinheitennr, String.Empty))
        ' A False from OleCommand is passed straight back without any message from this method.
        If Not OleCommand(mccmd, "MVERTRAG_TOP") Then
            Return False
        End If
        Return True
' Reached only through On Error, because Return True above ends the normal path before this label.
Err_Delete_MVERTRAG_TOP:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_MVERTRAG_TOP")
        Return False


    End Function

    ''' <summary>
    ''' Overwrites the stored row with the passed object's values. It first passes the stored and
    ''' the caller's MVTaeda to CheckAEDA and returns False if that check fails, so the row is left
    ''' untouched.
    ''' </summary>
    Public Function Update_MVERTRAG_TOP(ByVal mMVERTRAG_TOP As MVERTRAG_TOP) As Boolean
        Dim mSQL As String
        Dim mccmd As OleDbCommand
        Dim mMVERTRAG_TOP_ALT As New MVERTRAG_TOP
        On Error GoTo Err_Update_MVERTRAG_TOP

        ' If no row has this key, Read returns Nothing and accessing its field on the next line
        ' raises an error. The handler below then shows the message and returns False.
        mMVERTRAG_TOP_ALT = mMVERTRAG_TOP_ALT.Read_MVERTRAG_TOP(mMVERTRAG_TOP.MVTvertragsnr, mMVERTRAG_TOP.MVTeinheitennr)

        ' VB allows access to the private field of another instance of the same class, so the
        ' stored stamp is read without going through the property.
        If Not CheckAEDA(mMVERTRAG_TOP_ALT.mMVTaeda, mMVERTRAG_TOP.MVTaeda) Then
            Return False
        End If
        ' Example: "X" or Nothing becomes " ", while "*" stays "*". The change is made on the
        ' caller's object, because the class is a reference type.
        If mMVERTRAG_TOP.MVTloek <> "*" Then mMVERTRAG_TOP.MVTloek = " "
        ' Replace_Az edits the same instance in place, so its return value is not needed here.
        Replace_Az(mMVERTRAG_TOP)
        ' The text has six ? placeholders: new unit number, description, bkindex, loek, eruser,
        ' and the WHERE unit number. The AddWithValue calls below must stay in exactly that order.
        ' Dates are converted with VB's default Date-to-String conversion, which follows the
        ' current culture, and amounts are formatted by StrFld. MVTaeda and MVTaeuser are replaced
        ' by Now() and gWinUser, while MVTerda and MVTeruser come from the object, so the creation
        ' data is whatever the caller holds.
        mSQL = ("UPDATE MVERTRAG_TOP set MVTvertragsnr = " & gAZ & mMVERTRAG_TOP.MVTvertragsnr & gAZ _
                & ", MVTprojektnr = " & gAZ & mMVERTRAG_TOP.MVTprojektnr & gAZ _
                & ", MVTeinheitennr = ?" _
                & ", MVTbezeichnung = ?" _
                & ", MVTdatum = " & gAZ & mMVERTRAG_TOP.MVTdatum & gAZ _
                & ", MVTnetto = " & gAZ & StrFld(mMVERTRAG_TOP.MVTnetto) & gAZ _
                & ", MVTnettoA = " & gAZ & StrFld(mMVERTRAG_TOP.MVTnettoA) & gAZ _
                & ", MVTmwstproz = " & gAZ & StrFld(mMVERTRAG_TOP.MVTmwstproz) & gAZ _
                & ", MVTmwst = " & gAZ & StrFld(mMVERTRAG_TOP.MVTmwst) & gAZ _
                & ", MVTmwstA = " & gAZ & StrFld(mMVERTRAG_TOP.MVTmwstA) & gAZ _
                & ", MVTbrutto = " & gAZ & StrFld(mMVERTRAG_TOP.MVTbrutto) & gAZ _
                & ", MVTbruttoA = " & gAZ & StrFld(mMVERTRAG_TOP.MVTbruttoA) & gAZ _
                & ", MVTdatum2 = " & gAZ & mMVERTRAG_TOP.MVTdatum2 & gAZ _
                & ", MVTnetto2 = " & gAZ & StrFld(mMVERTRAG_TOP.MVTnetto2) & gAZ _
                & ", MVTmwstproz2 = " & gAZ & StrFld(mMVERTRAG_TOP.MVTmwstproz2) & gAZ _
                & ", MVTmwst2 = " & gAZ & StrFld(mMVERTRAG_TOP.MVTmwst2) & gAZ _
                & ", MVTbrutto2 = " & gAZ & StrFld(mMVERTRAG_TOP.MVTbrutto2) & gAZ _
                & ", MVTnetto2A = " & gAZ & StrFld(mMVERTRAG_TOP.MVTnetto2A) & gAZ _
                & ", MVTmwst2A = " & gAZ & StrFld(mMVERTRAG_TOP.MVTmwst2A) & gAZ _
                & ", MVTbrutto2A = " & gAZ & StrFld(mMVERTRAG_TOP.MVTbrutto2A) & gAZ _
                & ", MVTbkindex = ?" _
                & ", MVTloek = ?" _
                & ", MVTaeda = " & gAZ & Now() & gAZ _
                & ", MVTaeuser = " & gAZ & gWinUser & gAZ _
                & ", MVTerda = " & gAZ & mMVERTRAG_TOP.MVTerda & gAZ _
                & ", MVTeruser = ?" _
                & "  WHERE MVTvertragsnr = " & mMVERTRAG_TOP.MVTvertragsnr & " AND MVTeinheitennr = ?")

        mccmd = New OleDbCommand(mSQL, gCnn)
        ' Both unit-number parameters take the same value, so the SET clause rewrites
        ' MVTeinheitennr with the key the row was found by. This method cannot move a row to a
        ' different unit number.
        mccmd.Parameters.AddWithValue("@MVTeinheitennrNeu", If(mMVERTRAG_TOP.MVTeinheitennr, String.Empty))
        mccmd.Parameters.AddWithValue("@MVTbezeichnung", If(mMVERTRAG_TOP.MVTbezeichnung, String.Empty))
        mccmd.Parameters.AddWithValue("@MVTbkindex", If(mMVERTRAG_TOP.MVTbkindex, String.Empty))
        mccmd.Parameters.AddWithValue("@MVTloek", If(mMVERTRAG_TOP.MVTloek, String.Empty))
        mccmd.Parameters.AddWithValue("@MVTeruser", If(mMVERTRAG_TOP.MVTeruser, String.Empty))
        mccmd.Parameters.AddWithValue("@MVTeinheitennr", If(mMVERTRAG_TOP.MVTeinheitennr, String.Empty))
        ' As in Delete, a False from OleCommand is returned without a message from this method.
        If Not OleCommand(mccmd, "MVERTRAG_TOP") Then
            Return False
        Else
            Return True
        End If
' Only reached through On Error, including the error raised when the stamp comparison finds no
' existing row.
Err_Update_MVERTRAG_TOP:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MVERTRAG_TOP")
        Return False

    End Function

    ''' <summary>
    ''' Adds a new row from the passed object. The caller's MVTaeda, MVTaeuser, MVTerda and
    ''' MVTeruser are ignored, because both stamps are filled from Now() and gWinUser.
    ''' </summary>
    Public Function Insert_MVERTRAG_TOP(ByVal mMVERTRAG_TOP As MVERTRAG_TOP) As Boolean
        Dim mSQL As String
        Dim mccmd As OleDbCommand
        On Error GoTo Err_Insert_MVERTRAG_TOP

        ' Same normalisation as in Update, also applied to the caller's object.
        If mMVERTRAG_TOP.MVTloek <> "*" Then mMVERTRAG_TOP.MVTloek = " "
        Replace_Az(mMVERTRAG_TOP)

        ' There are 27 columns and 27 values. The five ? placeholders are, in order: unit number,
        ' description, bkindex, status and loek, matching the AddWithValue order below. Adding or
        ' moving a column requires keeping the column list, the value list and the parameter order
        ' aligned.
        mSQL = ("INSERT INTO MVERTRAG_TOP (MVTvertragsnr, MVTprojektnr, MVTeinheitennr, MVTbezeichnung, MVTdatum, MVTnetto, MVTnettoA, MVTmwstproz, MVTmwst, MVTmwstA, MVTbrutto, MVTbruttoA, MVTdatum2, MVTnetto2, MVTmwstproz2, MVTmwst2, MVTbrutto2, MVTnetto2A, MVTmwst2A, MVTbrutto2A, MVTbkindex, MVTstatus, MVTloek, MVTaeda, MVTaeuser, MVTerda, MVTeruser) " _
                & "VALUES (" & gAZ & mMVERTRAG_TOP.MVTvertragsnr & gAZ _
                & ", " & gAZ & mMVERTRAG_TOP.MVTprojektnr & gAZ _
                & ", ?" _
                & ", ?" _
                & ", " & gAZ & mMVERTRAG_TOP.MVTdatum & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTnetto) & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTnettoA) & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTmwstproz) & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTmwst) & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTmwstA) & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTbrutto) & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTbruttoA) & gAZ _
                & ", " & gAZ & mMVERTRAG_TOP.MVTdatum2 & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTnetto2) & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTmwstproz2) & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTmwst2) & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTbrutto2) & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTnetto2A) & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTmwst2A) & gAZ _
                & ", " & gAZ & StrFld(mMVERTRAG_TOP.MVTbrutto2A) & gAZ _
                & ", ?" _
                & ", ?" _
                & ", ?" _
                & ", " & gAZ & Now() & gAZ _
                & ", " & gAZ & gWinUser & gAZ _
                & ", " & gAZ & Now() & gAZ _
                & ", " & gAZ & gWinUser & gAZ & ")")

        mccmd = New OleDbCommand(mSQL, gCnn)
        mccmd.Parameters.AddWithValue("@MVTeinheitennr", If(mMVERTRAG_TOP.MVTeinheitennr, String.Empty))
        mccmd.Parameters.AddWithValue("@MVTbezeichnung", If(mMVERTRAG_TOP.MVTbezeichnung, String.Empty))
        mccmd.Parameters.AddWithValue("@MVTbkindex", If(mMVERTRAG_TOP.MVTbkindex, String.Empty))
        mccmd.Parameters.AddWithValue("@MVTstatus", If(mMVERTRAG_TOP.MVTstatus, String.Empty))
        mccmd.Parameters.AddWithValue("@MVTloek", If(mMVERTRAG_TOP.MVTloek, String.Empty))
        If Not OleCommand(mccmd, "MVERTRAG_TOP") Then
            Return False
        Else
            Return True
        End If
Err_Insert_MVERTRAG_TOP:
        ' DupKeyError decides from the error text whether the key already exists. In that case the
        ' message shows the project number and the unit number, not the contract number.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden" & vbNewLine _
                     & mMVERTRAG_TOP.MVTprojektnr & "/" & mMVERTRAG_TOP.MVTeinheitennr, MsgBoxStyle.Critical, "Fehler in Insert MVERTRAG_TOP")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert MVERTRAG_TOP")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns a new, filled instance for the given contract and unit number. It returns Nothing
    ''' when no row matches, and also after an error, where a message box is shown as well. Read()
    ''' is called before HasRows, and HasRows reports whether the query returned any rows at all. If
    ''' several rows match, only the first is copied.
    ''' </summary>
    Public Function Read_MVERTRAG_TOP(ByVal nMVTvertragsnr As Long, ByVal nMVTeinheitennr As String) As MVERTRAG_TOP
        Dim mSQL As String
        Dim mccmd As OleDbCommand
        Dim oReader As OleDbDataReader
        Dim mMVERTRAG_TOP As New MVERTRAG_TOP
        On Error GoTo Err_Read_MVERTRAG_TOP

        mSQL = "SELECT * FROM MVERTRAG_TOP WHERE MVTvertragsnr = " & nMVTvertragsnr & " AND MVTeinheitennr = ?"
        mccmd = New OleDbCommand(mSQL, gCnn)
        mccmd.Parameters.AddWithValue("@MVTeinheitennr", If(nMVTeinheitennr, String.Empty))
        oReader = mccmd.ExecuteReader
        oReader.Read()

        If oReader.HasRows Then
            ' CheckDBNull converts each column according to the given type code. The amount
            ' columns use VTCDbl and are then assigned to Decimal properties.
            mMVERTRAG_TOP.MVTvertragsnr = CheckDBNull(oReader.Item("MVTvertragsnr"), enumObjectType.VTLong)
            mMVERTRAG_TOP.MVTprojektnr = CheckDBNull(oReader.Item("MVTprojektnr"), enumObjectType.VTLong)
            mMVERTRAG_TOP.MVTeinheitennr = CheckDBNull(oReader.Item("MVTeinheitennr"), enumObjectType.VTChar)
            mMVERTRAG_TOP.MVTbezeichnung = CheckDBNull(oReader.Item("MVTbezeichnung"), enumObjectType.VTChar)
            mMVERTRAG_TOP.MVTdatum = CheckDBNull(oReader.Item("MVTdatum"), enumObjectType.VTDate)
            mMVERTRAG_TOP.MVTnetto = CheckDBNull(oReader.Item("MVTnetto"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTnettoA = CheckDBNull(oReader.Item("MVTnettoA"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTmwstproz = CheckDBNull(oReader.Item("MVTmwstproz"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTmwst = CheckDBNull(oReader.Item("MVTmwst"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTmwstA = CheckDBNull(oReader.Item("MVTmwstA"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTbrutto = CheckDBNull(oReader.Item("MVTbrutto"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTbruttoA = CheckDBNull(oReader.Item("MVTbruttoA"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTdatum2 = CheckDBNull(oReader.Item("MVTdatum2"), enumObjectType.VTDate)
            mMVERTRAG_TOP.MVTnetto2 = CheckDBNull(oReader.Item("MVTnetto2"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTmwstproz2 = CheckDBNull(oReader.Item("MVTmwstproz2"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTmwst2 = CheckDBNull(oReader.Item("MVTmwst2"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTbrutto2 = CheckDBNull(oReader.Item("MVTbrutto2"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTnetto2A = CheckDBNull(oReader.Item("MVTnetto2A"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTmwst2A = CheckDBNull(oReader.Item("MVTmwst2A"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTbrutto2A = CheckDBNull(oReader.Item("MVTbrutto2A"), enumObjectType.VTCDbl)
            mMVERTRAG_TOP.MVTbkindex = CheckDBNull(oReader.Item("MVTbkindex"), enumObjectType.VTChar)
            mMVERTRAG_TOP.MVTstatus = CheckDBNull(oReader.Item("MVTstatus"), enumObjectType.VTChar)
            mMVERTRAG_TOP.MVTloek = CheckDBNull(oReader.Item("MVTloek"), enumObjectType.VTChar)
            mMVERTRAG_TOP.MVTaeda = CheckDBNull(oReader.Item("MVTaeda"), enumObjectType.VTDate)
            mMVERTRAG_TOP.MVTaeuser = CheckDBNull(oReader.Item("MVTaeuser"), enumObjectType.VTChar)
            mMVERTRAG_TOP.MVTerda = CheckDBNull(oReader.Item("MVTerda"), enumObjectType.VTDate)
            mMVERTRAG_TOP.MVTeruser = CheckDBNull(oReader.Item("MVTeruser"), enumObjectType.VTChar)

        Else
            ' No matching row: the caller receives Nothing with no message, which Update relies on
            ' to raise its error.
            mMVERTRAG_TOP = Nothing
        End If
        ' The reader is closed only on this normal path, before the result is returned.
        oReader.Close()

        Return mMVERTRAG_TOP

' Only reached through On Error. The caller gets Nothing, just as when no row matches.
Err_Read_MVERTRAG_TOP:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_MVERTRAG_TOP")
        Return Nothing
    End Function

#End Region

    ''' <summary>
    ''' Replaces each double quote with a single quote in five string fields. For example, a
    ''' description of 2"x4 becomes 2'x4. The parameter has no declared type, so the property
    ''' accesses are late bound. The changes land in the caller's object because it is passed as a
    ''' reference. MVTbkindex and MVTstatus are not processed.
    ''' </summary>
    Private Function Replace_Az(mMVERTRAG_TOP) As MVERTRAG_TOP

        mMVERTRAG_TOP.MVTeinheitennr = Replace(mMVERTRAG_TOP.MVTeinheitennr, """", "'")
        mMVERTRAG_TOP.MVTbezeichnung = Replace(mMVERTRAG_TOP.MVTbezeichnung, """", "'")
        mMVERTRAG_TOP.MVTloek = Replace(mMVERTRAG_TOP.MVTloek, """", "'")
        mMVERTRAG_TOP.MVTaeuser = Replace(mMVERTRAG_TOP.MVTaeuser, """", "'")
        mMVERTRAG_TOP.MVTeruser = Replace(mMVERTRAG_TOP.MVTeruser, """", "'")

        Return mMVERTRAG_TOP
    End Function

#Region "MVERTRAG_TOP Properties"

    ''' <summary>
    ''' First key part. Every WHERE clause compares it as a bare number.
    ''' </summary>
    Public Property MVTvertragsnr() As Long
        Get
            Return mMVTvertragsnr
        End Get
        Set(ByVal Value As Long)
            mMVTvertragsnr = Value
        End Set
    End Property

    Public Property MVTprojektnr() As Long
        Get
            Return mMVTprojektnr
        End Get
        Set(ByVal Value As Long)
            mMVTprojektnr = Value
        End Set
    End Property

    ''' <summary>
    ''' Second key part. Every command sends it as an empty string when it is Nothing.
    ''' </summary>
    Public Property MVTeinheitennr() As String
        Get
            Return mMVTeinheitennr
        End Get
        Set(ByVal Value As String)
            mMVTeinheitennr = Value
        End Set
    End Property

    Public Property MVTbezeichnung() As String
        Get
            Return mMVTbezeichnung
        End Get
        Set(ByVal Value As String)
            mMVTbezeichnung = Value
        End Set
    End Property

    Public Property MVTdatum() As Date
        Get
            Return mMVTdatum
        End Get
        Set(ByVal Value As Date)
            mMVTdatum = Value
        End Set
    End Property

    Public Property MVTnetto() As Decimal
        Get
            Return mMVTnetto
        End Get
        Set(ByVal Value As Decimal)
            mMVTnetto = Value
        End Set
    End Property

    Public Property MVTnettoA() As Decimal
        Get
            Return mMVTnettoA
        End Get
        Set(ByVal Value As Decimal)
            mMVTnettoA = Value
        End Set
    End Property

    Public Property MVTmwstproz() As Decimal
        Get
            Return mMVTmwstproz
        End Get
        Set(ByVal Value As Decimal)
            mMVTmwstproz = Value
        End Set
    End Property

    Public Property MVTmwst() As Decimal
        Get
            Return mMVTmwst
        End Get
        Set(ByVal Value As Decimal)
            mMVTmwst = Value
        End Set
    End Property

    Public Property MVTmwstA() As Decimal
        Get
            Return mMVTmwstA
        End Get
        Set(ByVal Value As Decimal)
            mMVTmwstA = Value
        End Set
    End Property

    Public Property MVTbrutto() As Decimal
        Get
            Return mMVTbrutto
        End Get
        Set(ByVal Value As Decimal)
            mMVTbrutto = Value
        End Set
    End Property

    Public Property MVTbruttoA() As Decimal
        Get
            Return mMVTbruttoA
        End Get
        Set(ByVal Value As Decimal)
            mMVTbruttoA = Value
        End Set
    End Property

    Public Property MVTdatum2() As Date
        Get
            Return mMVTdatum2
        End Get
        Set(ByVal Value As Date)
            mMVTdatum2 = Value
        End Set
    End Property

    Public Property MVTnetto2() As Decimal
        Get
            Return mMVTnetto2
        End Get
        Set(ByVal Value As Decimal)
            mMVTnetto2 = Value
        End Set
    End Property

    Public Property MVTmwstproz2() As Decimal
        Get
            Return mMVTmwstproz2
        End Get
        Set(ByVal Value As Decimal)
            mMVTmwstproz2 = Value
        End Set
    End Property

    Public Property MVTmwst2() As Decimal
        Get
            Return mMVTmwst2
        End Get
        Set(ByVal Value As Decimal)
            mMVTmwst2 = Value
        End Set
    End Property

    Public Property MVTbrutto2() As Decimal
        Get
            Return mMVTbrutto2
        End Get
        Set(ByVal Value As Decimal)
            mMVTbrutto2 = Value
        End Set
    End Property

    Public Property MVTnetto2A() As Decimal
        Get
            Return mMVTnetto2A
        End Get
        Set(ByVal Value As Decimal)
            mMVTnetto2A = Value
        End Set
    End Property

    Public Property MVTmwst2A() As Decimal
        Get
            Return mMVTmwst2A
        End Get
        Set(ByVal Value As Decimal)
            mMVTmwst2A = Value
        End Set
    End Property

    Public Property MVTbrutto2A() As Decimal
        Get
            Return mMVTbrutto2A
        End Get
        Set(ByVal Value As Decimal)
            mMVTbrutto2A = Value
        End Set
    End Property

    Public Property MVTbkindex() As String
        Get
            Return mMVTbkindex
        End Get
        Set(ByVal Value As String)
            mMVTbkindex = Value
        End Set
    End Property

    Public Property MVTstatus() As String
        Get
            Return mMVTstatus
        End Get
        Set(ByVal Value As String)
            mMVTstatus = Value
        End Set
    End Property

    ''' <summary>
    ''' After Insert or Update, only "*" is kept; any other value, including Nothing, is stored as a
    ''' single space.
    ''' </summary>
    Public Property MVTloek() As String
        Get
            Return mMVTloek
        End Get
        Set(ByVal Value As String)
            mMVTloek = Value
        End Set
    End Property

    ''' <summary>
    ''' Compared with the stored value through CheckAEDA at the start of Update. The value written
    ''' back is Now(), not this property.
    ''' </summary>
    Public Property MVTaeda() As Date
        Get
            Return mMVTaeda
        End Get
        Set(ByVal Value As Date)
            mMVTaeda = Value
        End Set
    End Property

    Public Property MVTaeuser() As String
        Get
            Return mMVTaeuser
        End Get
        Set(ByVal Value As String)
            mMVTaeuser = Value
        End Set
    End Property

    Public Property MVTerda() As Date
        Get
            Return mMVTerda
        End Get
        Set(ByVal Value As Date)
            mMVTerda = Value
        End Set
    End Property

    Public Property MVTeruser() As String
        Get
            Return mMVTeruser
        End Get
        Set(ByVal Value As String)
            mMVTeruser = Value
        End Set
    End Property

#End Region

#Region "DD Properties"
    ''' <summary>
    ''' These underscore-prefixed properties hold project and unit data that are not columns of this
    ''' table. None of the CRUD methods reads or writes them, so an object returned by Read has them
    ''' at their defaults until they are set.
    ''' </summary>
    Public Property _PJname() As String
        Get
            Return m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property

    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property

    Public Property _TOPeinheitenart() As String
        Get
            Return m_TOPeinheitenart
        End Get
        Set(ByVal Value As String)
            m_TOPeinheitenart = Value
        End Set
    End Property

    Public Property _TOPparifizierung() As String
        Get
            Return m_TOPparifizierung
        End Get
        Set(ByVal Value As String)
            m_TOPparifizierung = Value
        End Set
    End Property

    Public Property _TOPgeschoss() As String
        Get
            Return m_TOPgeschoss
        End Get
        Set(ByVal Value As String)
            m_TOPgeschoss = Value
        End Set
    End Property

    Public Property _TOPeinheitenart3() As String
        Get
            Return m_TOPeinheitenart3
        End Get
        Set(ByVal Value As String)
            m_TOPeinheitenart3 = Value
        End Set
    End Property

    Public Property _TOPeinheitenart4() As String
        Get
            Return m_TOPeinheitenart4
        End Get
        Set(ByVal Value As String)
            m_TOPeinheitenart4 = Value
        End Set
    End Property

    Public Property _TOPeinheitenart5() As String
        Get
            Return m_TOPeinheitenart5
        End Get
        Set(ByVal Value As String)
            m_TOPeinheitenart5 = Value
        End Set
    End Property

    Public Property _TOPvkadnr() As Long
        Get
            Return m_TOPvkadnr
        End Get
        Set(ByVal Value As Long)
            m_TOPvkadnr = Value
        End Set
    End Property

    Public Property _TOPvkadnr2() As Long
        Get
            Return m_TOPvkadnr2
        End Get
        Set(ByVal Value As Long)
            m_TOPvkadnr2 = Value
        End Set
    End Property

#End Region

End Class
