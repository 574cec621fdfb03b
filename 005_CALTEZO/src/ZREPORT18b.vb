Imports GCON

''' <summary>
''' Holds one row of the ZREPORT18b table, and also writes such a row to the database.
''' </summary>
Public Class ZREPORT18b

#Region "Properties"
    Private mPJbereich As String
    Private mPJprojektnr As Long
    Private mPJname As String
    Private mDatumSort As String
    Private mDatum As String
    Private mWEges As Long
    Private mWEanz As Long
    Private mWEkum As Double
    Private mGSges As Long
    Private mGSanz As Long
    Private mGSkum As Double
    Private mAPges As Long
    Private mAPanz As Long
    Private mAPkum As Double
#End Region

#Region "Methods"
    ''' <summary>
    ''' Writes the values of the passed object as one new row, not those of the instance it is
    ''' called on. Returns True only when OleCommand reports success; every other path returns
    ''' False.
    ''' </summary>
    Public Function Insert_ZREPORT18b(ByVal mZREPORT18b As ZREPORT18b) As Boolean

        ' Any runtime error while building or running the command jumps to errHandler, so no
        ' exception reaches the caller.
        On Error GoTo errHandler

        Dim mCmd As OleDb.OleDbCommand
        Dim mSQLstr As String

        ' OleDb binds "?" placeholders by position, so the fourteen AddWithValue calls below must
        ' stay in the same order as this column list. Adding a column means adding a placeholder
        ' and a parameter at the matching spot.
        mSQLstr = "INSERT INTO ZREPORT18b (ReportUser, PJbereich, PJprojektnr, DatumSort, Datum, WEges, WEanz, WEkum, GSges, GSanz, GSkum, APges, APanz, APkum) " & _
                    " VALUES(?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?) "

        mCmd = New OleDb.OleDbCommand(mSQLstr, gCnn)
        ' ReportUser comes from the global gWinUser rather than from the object. Appending ""
        ' turns a Nothing string into an empty one, so no parameter here is bound to Nothing.
        mCmd.Parameters.AddWithValue("?", GCON.gWinUser & "")
        mCmd.Parameters.AddWithValue("?", mZREPORT18b.PJbereich & "")
        ' The project number is bound as text, e.g. 4711 becomes "4711".
        mCmd.Parameters.AddWithValue("?", CStr(mZREPORT18b.PJprojektnr))
        mCmd.Parameters.AddWithValue("?", mZREPORT18b.DatumSort & "")
        mCmd.Parameters.AddWithValue("?", mZREPORT18b.Datum & "")
        ' The nine WE, GS and AP figures, both Long and Double, all pass through StrFld before
        ' binding.
        mCmd.Parameters.AddWithValue("?", StrFld(mZREPORT18b.WEges))
        mCmd.Parameters.AddWithValue("?", StrFld(mZREPORT18b.WEanz))
        mCmd.Parameters.AddWithValue("?", StrFld(mZREPORT18b.WEkum))
        mCmd.Parameters.AddWithValue("?", StrFld(mZREPORT18b.GSges))
        mCmd.Parameters.AddWithValue("?", StrFld(mZREPORT18b.GSanz))
        mCmd.Parameters.AddWithValue("?", StrFld(mZREPORT18b.GSkum))
        mCmd.Parameters.AddWithValue("?", StrFld(mZREPORT18b.APges))
        mCmd.Parameters.AddWithValue("?", StrFld(mZREPORT18b.APanz))
        mCmd.Parameters.AddWithValue("?", StrFld(mZREPORT18b.APkum))
        ' A False from OleCommand is passed straight on without the message boxes below.
        If Not OleCommand(mCmd, "ZREPORT18b") Then Return False

        Return True


errHandler:

        ' DupKeyError inspects the error text to choose between the duplicate-key message and the
        ' generic one showing error number and description.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ZREPORT18b")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ZREPORT18b")
            Return False
        End If

    End Function
#End Region

#Region "propertys"
    Public Property PJbereich As String
        Get
            Return mPJbereich
        End Get
        Set(ByVal value As String)
            mPJbereich = value
        End Set
    End Property

    Public Property PJprojektnr As Long
        Get
            Return mPJprojektnr
        End Get
        Set(ByVal value As Long)
            mPJprojektnr = value
        End Set
    End Property

    Public Property PJname As String
        Get
            Return mPJname
        End Get
        Set(ByVal value As String)
            mPJname = value
        End Set
    End Property

    Public Property DatumSort As String
        Get
            Return mDatumSort
        End Get
        Set(ByVal value As String)
            mDatumSort = value
        End Set
    End Property

    Public Property Datum As String
        Get
            Return mDatum
        End Get
        Set(ByVal value As String)
            mDatum = value
        End Set
    End Property

    Public Property WEges As Long
        Get
            Return mWEges
        End Get
        Set(ByVal value As Long)
            mWEges = value
        End Set
    End Property

    Public Property WEanz As Long
        Get
            Return mWEanz
        End Get
        Set(ByVal value As Long)
            mWEanz = value
        End Set
    End Property

    Public Property WEkum As Double
        Get
            Return mWEkum
        End Get
        Set(ByVal value As Double)
            mWEkum = value
        End Set
    End Property

    Public Property GSges As Long
        Get
            Return mGSges
        End Get
        Set(ByVal value As Long)
            mGSges = value
        End Set
    End Property

    Public Property GSanz As Long
        Get
            Return mGSanz
        End Get
        Set(ByVal value As Long)
            mGSanz = value
        End Set
    End Property

    Public Property GSkum As Double
        Get
            Return mGSkum
        End Get
        Set(ByVal value As Double)
            mGSkum = value
        End Set
    End Property

    Public Property APges As Long
        Get
            Return mAPges
        End Get
        Set(ByVal value As Long)
            mAPges = value
        End Set
    End Property

    Public Property APanz As Long
        Get
            Return mAPanz
        End Get
        Set(ByVal value As Long)
            mAPanz = value
        End Set
    End Property

    Public Property APkum As Double
        Get
            Return mAPkum
        End Get
        Set(ByVal value As Double)
            mAPkum = value
        End Set
    End Property


#End Region

End Class


''' <summary>
''' Keeps the rows of one ZREPORT18b query in memory, keyed by their 1-based position in the order
''' the reader returned them.
''' </summary>
Public Class ZREPORT18bListe

#Region "Variables"
    ''' <summary>
    ''' Keys are the Long counter from the load loop, so the first row has key 1 and the last has
    ''' key Count_ZR18b.
    ''' </summary>
    Private lstZR18B As New SortedList
#End Region

#Region "Methods_Load"
    ''' <summary>
    ''' Rebuilds the list from a SELECT whose limit clause and WHERE text arrive as raw SQL
    ''' fragments from the caller.
    ''' </summary>
    Public Sub Load_ZREPORT18b_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim mZR18b As ZREPORT18b
        Dim mCnt As Long
        Dim mSQLstr As String
        Dim mCmd As OleDb.OleDbCommand
        Dim mRd As OleDb.OleDbDataReader

        ' Cleared before the error handler is armed, so even a failed load leaves no rows from an
        ' earlier load behind.
        lstZR18B.Clear()

        On Error GoTo errHandler

        'Standard aus SQLworklist lesen
        mSQLstr = "SELECT " & gSQLlimit & " * " & _
                  "FROM ZREPORT18B " & _
                  gSQLwhere


        mCmd = New OleDb.OleDbCommand(mSQLstr, gCnn)
        mRd = mCmd.ExecuteReader()

        Do While mRd.Read()

            mCnt = mCnt + 1
            mZR18b = New ZREPORT18b

            ' CheckDBNull converts each column to the requested type. PJname and ReportUser are
            ' not read, so PJname stays Nothing on loaded rows.
            mZR18b.PJbereich = CheckDBNull(mRd.Item("PJbereich"), enumObjectType.StrType)
            mZR18b.PJprojektnr = CheckDBNull(mRd.Item("PJprojektnr"), enumObjectType.LngType)

            mZR18b.WEges = CheckDBNull(mRd.Item("WEges"), enumObjectType.LngType)
            mZR18b.WEanz = CheckDBNull(mRd.Item("WEanz"), enumObjectType.LngType)
            mZR18b.WEkum = CheckDBNull(mRd.Item("WEkum"), enumObjectType.DblType)

            mZR18b.GSges = CheckDBNull(mRd.Item("GSges"), enumObjectType.LngType)
            mZR18b.GSanz = CheckDBNull(mRd.Item("GSanz"), enumObjectType.LngType)
            mZR18b.GSkum = CheckDBNull(mRd.Item("GSkum"), enumObjectType.DblType)

            mZR18b.APges = CheckDBNull(mRd.Item("APges"), enumObjectType.LngType)
            mZR18b.APanz = CheckDBNull(mRd.Item("APanz"), enumObjectType.LngType)
            mZR18b.APkum = CheckDBNull(mRd.Item("APkum"), enumObjectType.DblType)

            mZR18b.Datum = CheckDBNull(mRd.Item("Datum"), enumObjectType.StrType)
            mZR18b.DatumSort = CheckDBNull(mRd.Item("DatumSort"), enumObjectType.StrType)

            'liste füllen
            lstZR18B.Add(mCnt, mZR18b)

        Loop
        mRd.Close()

        Exit Sub

' Reached on any error while querying or reading, and rows added before the error stay in the
' list. mRd is still Nothing if ExecuteReader itself failed, hence the check.
errHandler:
        If mRd IsNot Nothing AndAlso Not mRd.IsClosed Then mRd.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ZREPORT18b")

    End Sub

    ''' <summary>
    ''' Looks up a row by its 1-based key, and an index with no row, such as 0 or Count_ZR18b + 1,
    ''' yields Nothing. The result is the same instance held in the list, so changing it changes the
    ''' stored row.
    ''' </summary>
    Public Function Get_ZR18b(ByVal mIndex As Long) As ZREPORT18b

        Try
            Get_ZR18b = CType(lstZR18B.Item(mIndex), ZREPORT18b)
        Catch
            Get_ZR18b = Nothing
        End Try

    End Function

#End Region

#Region "Properties"
    ''' <summary>
    ''' Number of rows kept from the last load.
    ''' </summary>
    Public Property Count_ZR18b As Long
        Get
            Return lstZR18B.Count
        End Get
        Set(ByVal value As Long)
            'nur ReadOnly
        End Set
    End Property

#End Region

End Class
