''' <summary>
''' Represents one MVERTRAG_VST row, identified by contract number, unit number and month, together
''' with its net, VAT and gross amounts. It also carries the SQL to read, insert, update and delete
''' such rows over the shared OleDb connection GCON.syKonstanten.gCnn. The BO functions are instance
''' methods but take the row to act on as an argument; of the calling instance, only the xDate field
''' is touched. Every statement binds the unit number as a positional ? parameter, while numbers,
''' amounts and the month are concatenated into the SQL text. Errors are reported in a message box
''' and turned into False or Nothing.
''' </summary>
Public Class MVERTRAG_VST

    ''' <summary>
    ''' These are the three key columns: Delete, Update and Read locate a row by MVSvertragsnr,
    ''' MVSeinheitennr and MVSmonat together.
    ''' </summary>
    Private mMVSvertragsnr As Long
    Private mMVSeinheitennr As String
    Private mMVSmonat As Date
    Private mMVSnetto As Decimal
    Private mMVSmwstproz As Decimal
    Private mMVSmwst As Decimal
    Private mMVSbrutto As Decimal
    Private mMVSnetto2 As Decimal
    Private mMVSmwstproz2 As Decimal
    Private mMVSmwst2 As Decimal
    Private mMVSbrutto2 As Decimal
    Private mMVSbruttoG As Decimal
    Private mMVSprojektnr As Long

    ''' <summary>
    ''' These extra fields are not columns in any of the MVERTRAG_VST statements built in this
    ''' class.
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
    ''' This scratch field is shared by all BO functions. Each one overwrites it with the month as a
    ''' quoted short date before building its WHERE clause, so its value only matters between that
    ''' assignment and the statement built from it.
    ''' </summary>
    Private xDate As String

#Region "BO Funktionen"

    Public Function Delete_MVERTRAG_VST(mMVERTRAG_VST As MVERTRAG_VST) As Boolean

        On Error GoTo Error_Handler

        ' ToShortDateString drops the time of day and formats by the current culture, so the text
        ' compared against MVSmonat is the date part in the local short-date form.
        xDate = "'" & mMVERTRAG_VST.MVSmonat.ToShortDateString & "'"

        ' OleDb ignores parameter names and binds ? placeholders by position, so the single ? here
        ' takes the one parameter added below.
        Dim strSQL As String = "DELETE FROM MVERTRAG_VST WHERE MVSvertragsnr = " & mMVERTRAG_VST.MVSvertragsnr & " AND MVSeinheitennr = ? AND MVSmonat = " & xDate

        Dim oleCmd As New OleDb.OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        ' If(x, "") sends an empty string when the unit number is Nothing, so a Nothing unit
        ' number is matched as an empty string.
        oleCmd.Parameters.AddWithValue("@MVSeinheitennr", If(mMVERTRAG_VST.MVSeinheitennr, ""))

        ' OleCommand reports failure by returning False, and its result is passed straight
        ' through; exceptions that reach this method go to Error_Handler instead.
        If GCON.syFunktionen.OleCommand(oleCmd, "MVERTRAG_VST") = False Then
            Return False
        Else
            Return True
        End If

        Exit Function

Error_Handler:

        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_MVERTRAG_VST")
        Return False

    End Function

    Public Function Update_MVERTRAG_VST(mMVERTRAG_VST As MVERTRAG_VST) As Boolean

        Dim oleCmd As OleDb.OleDbCommand
        Dim strSQL As String
        Dim MVERTRAG_VST1 As New MVERTRAG_VST

        On Error GoTo Error_Handler

        xDate = "'" & mMVERTRAG_VST.MVSmonat.ToShortDateString & "'"

        ' The SET list also writes the three key columns, taking them from the same object that
        ' supplies the WHERE values. Each value is wrapped in gAZ, and each amount passes through
        ' StrFld before being embedded.
        strSQL = "UPDATE MVERTRAG_VST set " &
                    "MVSvertragsnr = " & GCON.syKonstanten.gAZ & mMVERTRAG_VST.MVSvertragsnr & GCON.syKonstanten.gAZ & ", " &
                    "MVSeinheitennr = ?, " &
                    "MVSmonat = " & GCON.syKonstanten.gAZ & mMVERTRAG_VST.MVSmonat & GCON.syKonstanten.gAZ & ", " &
                    "MVSprojektnr = " & GCON.syKonstanten.gAZ & mMVERTRAG_VST.MVSprojektnr & GCON.syKonstanten.gAZ & ", " &
                    "MVSnetto = " & GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSnetto) & GCON.syKonstanten.gAZ & ", " &
                    "MVSmwstproz = " & GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSmwstproz) & GCON.syKonstanten.gAZ & ", " &
                    "MVSmwst = " & GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSmwst) & GCON.syKonstanten.gAZ & ", " &
                    "MVSbrutto = " & GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSbrutto) & GCON.syKonstanten.gAZ & ", " &
                    "MVSnetto2 = " & GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSnetto2) & GCON.syKonstanten.gAZ & ", " &
                    "MVSmwstproz2 = " & GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSmwstproz2) & GCON.syKonstanten.gAZ & ", " &
                    "MVSmwst2 = " & GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSmwst2) & GCON.syKonstanten.gAZ & ", " &
                    "MVSbrutto2 = " & GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSbrutto2) & GCON.syKonstanten.gAZ & ", " &
                    "MVSbruttoG = " & GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSbruttoG) & GCON.syKonstanten.gAZ & " " &
                    " WHERE MVSvertragsnr = " & mMVERTRAG_VST.MVSvertragsnr & " AND MVSeinheitennr = ? AND MVSmonat = " & xDate

        oleCmd = New OleDb.OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        ' The SQL has two ? placeholders, the first in the SET list and the second in the WHERE
        ' clause. OleDb binds them in the order added, so these two lines must stay in this order;
        ' since both get the same value, the unit number is written back unchanged.
        oleCmd.Parameters.AddWithValue("@MVSeinheitennrNeu", If(mMVERTRAG_VST.MVSeinheitennr, ""))
        oleCmd.Parameters.AddWithValue("@MVSeinheitennr", If(mMVERTRAG_VST.MVSeinheitennr, ""))

        If GCON.syFunktionen.OleCommand(oleCmd, "MVERTRAG_VST") = False Then
            Return False
        Else
            Return True
        End If

        Exit Function

Error_Handler:

        ' Only exceptions arrive here; a False from OleCommand returns directly without a message.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MVERTRAG_VST")
        Return False

    End Function

    Public Function Insert_MVERTRAG_VST(mMVERTRAG_VST As MVERTRAG_VST) As Boolean

        On Error GoTo Error_Handler

        ' The column list and the VALUES list are paired by position. The ? in second place is
        ' MVSeinheitennr and is filled by the only parameter below, so adding a column means
        ' inserting its value at the same index.
        Dim strSQL As String = "INSERT INTO MVERTRAG_VST " &
                                "(MVSvertragsnr, MVSeinheitennr, MVSmonat, MVSprojektnr, MVSnetto, MVSmwstproz, MVSmwst, MVSbrutto, MVSnetto2, MVSmwstproz2, MVSmwst2, MVSbrutto2, MVSbruttoG) VALUES (" &
                                    GCON.syKonstanten.gAZ & mMVERTRAG_VST.MVSvertragsnr & GCON.syKonstanten.gAZ & ", " &
                                    "?, " &
                                    GCON.syKonstanten.gAZ & mMVERTRAG_VST.MVSmonat & GCON.syKonstanten.gAZ & ", " &
                                    GCON.syKonstanten.gAZ & mMVERTRAG_VST.MVSprojektnr & GCON.syKonstanten.gAZ & ", " &
                                    GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSnetto) & GCON.syKonstanten.gAZ & ", " &
                                    GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSmwstproz) & GCON.syKonstanten.gAZ & ", " &
                                    GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSmwst) & GCON.syKonstanten.gAZ & ", " &
                                    GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSbrutto) & GCON.syKonstanten.gAZ & ", " &
                                    GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSnetto2) & GCON.syKonstanten.gAZ & ", " &
                                    GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSmwstproz2) & GCON.syKonstanten.gAZ & ", " &
                                    GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSmwst2) & GCON.syKonstanten.gAZ & ", " &
                                    GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSbrutto2) & GCON.syKonstanten.gAZ & ", " &
                                    GCON.syKonstanten.gAZ & GCON.syFunktionen.StrFld(mMVERTRAG_VST.MVSbruttoG) & GCON.syKonstanten.gAZ & ")"

        Dim oleCmd As New OleDb.OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        ' Nothing becomes an empty string, which is then stored as the unit number of the new row.
        oleCmd.Parameters.AddWithValue("@MVSeinheitennr", If(mMVERTRAG_VST.MVSeinheitennr, ""))

        If GCON.syFunktionen.OleCommand(oleCmd, "MVERTRAG_VST") = False Then

            Return False
        Else
            Return True
        End If

        Exit Function

Error_Handler:

        ' DupKeyError decides from the error text alone whether the insert collided with an
        ' existing key, so the shorter message is chosen by wording, not by error number; both
        ' branches trace the description and return False.
        If GCON.syFunktionen.DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler In Insert MVERTRAG_VST")
            Trace.WriteLine(Err.Description)
        Else
            MsgBox("Fehler " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler In Insert MVERTRAG_VST")
            Trace.WriteLine(Err.Description)
        End If

        Return False

    End Function
    ''' <summary>
    ''' Builds a fresh MVERTRAG_VST from the row with the given contract number, unit number and
    ''' month; the instance it is called on supplies only the xDate scratch field.
    ''' </summary>
    Public Function Read_MVERTRAG_VST(nMVSvertragsnr As Long, nMVSeinheitennr As String, nMVSmonat As Date) As MVERTRAG_VST


        Dim nMVERTRAG_VST As New MVERTRAG_VST
        Dim MVERTRAG_VSTCmd As OleDb.OleDbCommand
        Dim MVERTRAG_VSTReader As OleDb.OleDbDataReader
        Dim strSQL As String

        On Error GoTo Error_Handler

        xDate = "'" & nMVSmonat.ToShortDateString & "'"

        strSQL = "Select * FROM MVERTRAG_VST WHERE MVSvertragsnr = " & nMVSvertragsnr & " AND MVSeinheitennr = ? AND MVSmonat = " & xDate

        MVERTRAG_VSTCmd = New OleDb.OleDbCommand(strSQL, GCON.syKonstanten.gCnn)
        MVERTRAG_VSTCmd.Parameters.AddWithValue("@MVSeinheitennr", If(nMVSeinheitennr, ""))
        MVERTRAG_VSTReader = MVERTRAG_VSTCmd.ExecuteReader
        ' Only the first row is read. HasRows tells whether the query returned any row at all, and
        ' when it did, the reader is already positioned on it.
        MVERTRAG_VSTReader.Read()

        If MVERTRAG_VSTReader.HasRows Then

            ' Each column goes through CheckDBNull with its target type, so database NULLs are
            ' dealt with there before reaching the typed properties; the m_PJ and m_TOP fields are
            ' left unset.
            nMVERTRAG_VST.MVSvertragsnr = GCON.syFunktionen.CheckDBNull(MVERTRAG_VSTReader("MVSvertragsnr"), GCON.syKonstanten.enumObjectType.CLng)
            nMVERTRAG_VST.MVSeinheitennr = GCON.syFunktionen.CheckDBNull(MVERTRAG_VSTReader("MVSeinheitennr"), GCON.syKonstanten.enumObjectType.CStr)
            nMVERTRAG_VST.MVSmonat = GCON.syFunktionen.CheckDBNull(MVERTRAG_VSTReader("MVSmonat"), GCON.syKonstanten.enumObjectType.CDate)
            nMVERTRAG_VST.MVSprojektnr = GCON.syFunktionen.CheckDBNull(MVERTRAG_VSTReader("MVSprojektnr"), GCON.syKonstanten.enumObjectType.CLng)
            nMVERTRAG_VST.MVSnetto = GCON.syFunktionen.CheckDBNull(MVERTRAG_VSTReader("MVSnetto"), GCON.syKonstanten.enumObjectType.CDec)
            nMVERTRAG_VST.MVSmwstproz = GCON.syFunktionen.CheckDBNull(MVERTRAG_VSTReader("MVSmwstproz"), GCON.syKonstanten.enumObjectType.CDec)
            nMVERTRAG_VST.MVSmwst = GCON.syFunktionen.CheckDBNull(MVERTRAG_VSTReader("MVSmwst"), GCON.syKonstanten.enumObjectType.CDec)
            nMVERTRAG_VST.MVSbrutto = GCON.syFunktionen.CheckDBNull(MVERTRAG_VSTReader("MVSbrutto"), GCON.syKonstanten.enumObjectType.CDec)
            nMVERTRAG_VST.MVSnetto2 = GCON.syFunktionen.CheckDBNull(MVERTRAG_VSTReader("MVSnetto2"), GCON.syKonstanten.enumObjectType.CDec)
            nMVERTRAG_VST.MVSmwstproz2 = GCON.syFunktionen.CheckDBNull(MVERTRAG_VSTReader("MVSmwstproz2"), GCON.syKonstanten.enumObjectType.CDec)
            nMVERTRAG_VST.MVSmwst2 = GCON.syFunktionen.CheckDBNull(MVERTRAG_VSTReader("MVSmwst2"), GCON.syKonstanten.enumObjectType.CDec)
            nMVERTRAG_VST.MVSbrutto2 = GCON.syFunktionen.CheckDBNull(MVERTRAG_VSTReader("MVSbrutto2"), GCON.syKonstanten.enumObjectType.CDec)
            nMVERTRAG_VST.MVSbruttoG = GCON.syFunktionen.CheckDBNull(MVERTRAG_VSTReader("MVSbruttoG"), GCON.syKonstanten.enumObjectType.CDec)

        Else

            ' A missing row yields Nothing, the same as an error in Error_Handler, so callers see
            ' no difference between the two apart from the message box.
            nMVERTRAG_VST = Nothing

        End If

        MVERTRAG_VSTReader.Close()

        Return nMVERTRAG_VST

        Exit Function

Error_Handler:

        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_MVERTRAG_VST")

        Return Nothing

    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' These are plain accessors without checks. The BO functions read these values to build their
    ''' SQL, so whatever is set here goes into the statements as is.
    ''' </summary>
    Public Property MVSvertragsnr() As Long
        Get
            MVSvertragsnr = mMVSvertragsnr
        End Get
        Set(value As Long)
            mMVSvertragsnr = value
        End Set
    End Property
    Public Property MVSeinheitennr() As String
        Get
            MVSeinheitennr = mMVSeinheitennr
        End Get
        Set(value As String)
            mMVSeinheitennr = value
        End Set
    End Property
    ''' <summary>
    ''' MVSmonat is part of the key. WHERE clauses compare it only through its short-date text,
    ''' while Insert and Update write it by concatenating the Date into the SQL.
    ''' </summary>
    Public Property MVSmonat() As Date
        Get
            MVSmonat = mMVSmonat
        End Get
        Set(value As Date)
            mMVSmonat = value
        End Set
    End Property
    Public Property MVSprojektnr() As Long
        Get
            MVSprojektnr = mMVSprojektnr
        End Get
        Set(value As Long)
            mMVSprojektnr = value
        End Set
    End Property
    ''' <summary>
    ''' Amounts are read back through CheckDBNull with CDec and written through StrFld. No property
    ''' derives one amount from another, so netto, mwst and brutto are kept consistent only by
    ''' whoever sets them.
    ''' </summary>
    Public Property MVSnetto() As Decimal
        Get
            MVSnetto = mMVSnetto
        End Get
        Set(value As Decimal)
            mMVSnetto = value
        End Set
    End Property
    Public Property MVSmwstproz() As Decimal
        Get
            MVSmwstproz = mMVSmwstproz
        End Get
        Set(value As Decimal)
            mMVSmwstproz = value
        End Set
    End Property
    Public Property MVSmwst() As Decimal
        Get
            MVSmwst = mMVSmwst
        End Get
        Set(value As Decimal)
            mMVSmwst = value
        End Set
    End Property
    Public Property MVSbrutto() As Decimal
        Get
            MVSbrutto = mMVSbrutto
        End Get
        Set(value As Decimal)
            mMVSbrutto = value
        End Set
    End Property
    Public Property MVSnetto2() As Decimal
        Get
            MVSnetto2 = mMVSnetto2
        End Get
        Set(value As Decimal)
            mMVSnetto2 = value
        End Set
    End Property
    Public Property MVSmwstproz2() As Decimal
        Get
            MVSmwstproz2 = mMVSmwstproz2
        End Get
        Set(value As Decimal)
            mMVSmwstproz2 = value
        End Set
    End Property
    Public Property MVSmwst2() As Decimal
        Get
            MVSmwst2 = mMVSmwst2
        End Get
        Set(value As Decimal)
            mMVSmwst2 = value
        End Set
    End Property
    Public Property MVSbrutto2() As Decimal
        Get
            MVSbrutto2 = mMVSbrutto2
        End Get
        Set(value As Decimal)
            mMVSbrutto2 = value
        End Set
    End Property
    Public Property MVSbruttoG() As Decimal
        Get
            MVSbruttoG = mMVSbruttoG
        End Get
        Set(value As Decimal)
            mMVSbruttoG = value
        End Set
    End Property

    ''' <summary>
    ''' The underscore properties only pass values to and from the m_PJ and m_TOP fields, and none
    ''' of the statements in this class stores them.
    ''' </summary>
    Public Property _PJname() As String
        Get
            _PJname = m_PJname
        End Get
        Set(value As String)
            m_PJname = value
        End Set
    End Property
    Public Property _PJkurzzeichen() As String
        Get
            _PJkurzzeichen = m_PJkurzzeichen
        End Get
        Set(value As String)
            m_PJkurzzeichen = value
        End Set
    End Property
    Public Property _TOPeinheitenart() As String
        Get
            _TOPeinheitenart = m_TOPeinheitenart
        End Get
        Set(value As String)
            m_TOPeinheitenart = value
        End Set
    End Property
    Public Property _TOPparifizierung() As String
        Get
            _TOPparifizierung = m_TOPparifizierung
        End Get
        Set(value As String)
            m_TOPparifizierung = value
        End Set
    End Property
    Public Property _TOPgeschoss() As String
        Get
            _TOPgeschoss = m_TOPgeschoss
        End Get
        Set(value As String)
            m_TOPgeschoss = value
        End Set
    End Property
    Public Property _TOPeinheitenart3() As String
        Get
            _TOPeinheitenart3 = m_TOPeinheitenart3
        End Get
        Set(value As String)
            m_TOPeinheitenart3 = value
        End Set
    End Property
    Public Property _TOPeinheitenart4() As String
        Get
            _TOPeinheitenart4 = m_TOPeinheitenart4
        End Get
        Set(value As String)
            m_TOPeinheitenart4 = value
        End Set
    End Property
    Public Property _TOPeinheitenart5() As String
        Get
            _TOPeinheitenart5 = m_TOPeinheitenart5
        End Get
        Set(value As String)
            m_TOPeinheitenart5 = value
        End Set
    End Property
    Public Property _TOPvkadnr() As Long
        Get
            _TOPvkadnr = m_TOPvkadnr
        End Get
        Set(value As Long)
            m_TOPvkadnr = value
        End Set
    End Property
    ''' <summary>
    ''' Like _TOPvkadnr, this is a Long, so it reads 0 until something sets it.
    ''' </summary>
    Public Property _TOPvkadnr2() As Long
        Get
            _TOPvkadnr2 = m_TOPvkadnr2
        End Get
        Set(value As Long)
            m_TOPvkadnr2 = value
        End Set
    End Property
#End Region


End Class
