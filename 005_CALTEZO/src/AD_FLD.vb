Imports GCON.syFunktionen
Imports GCON.syKonstanten


''' <summary>
''' Holds one AD_FLD row, keyed by the three Long columns ADFadnr, ADFnr and ADFpos with ADFwert as
''' its value, and carries insert, update, delete and read on gCnn plus helper properties that the
''' database methods never touch.
''' </summary>
Public Class AD_FLD


    'eigene Rekord-Funktionen
    Private mADFadnr As Long
    Private mADFnr As Long
    Private mADFpos As Long
    Private mADFwert As String

    Public Function Delete_AD_FLD(ByVal mAD_FLD As AD_FLD) As Boolean
        ' Errors are reported by message box and turned into a False result.
        On Error GoTo errDelete_AD_FLD
        Dim myCMD As OleDb.OleDbCommand
        ' All three key parts are numbers written straight into the SQL, so no parameters are
        ' needed; all three must match for a row to be removed.
        Dim strSQL As String = "DELETE FROM AD_FLD WHERE ADFadnr = " & mAD_FLD.ADFadnr & " AND ADFnr = " & mAD_FLD.ADFnr & " AND ADFpos = " & mAD_FLD.ADFpos

        myCMD = New OleDb.OleDbCommand(strSQL, gCnn)
        If OleCommand(myCMD, "AD_FLD") = False Then Return False
        Return True
errDelete_AD_FLD:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_AD_FLD")
        Return False
    End Function

    Public Function Update_AD_FLD(ByVal mAD_FLD As AD_FLD) As Boolean
        Dim myUpdt As New AD_FLD
        On Error GoTo errUpdate_AD_FLD
        Call Replace_Az(mAD_FLD)
        ' The WHERE clause uses the same three key values that the SET list writes back, so in
        ' effect only ADFwert changes for the matched row.
        Dim strSQL As String = "UPDATE AD_FLD set " & _
        "ADFadnr = ?, " & _
        "ADFnr = ?, " & _
        "ADFpos = ?, " & _
        "ADFwert = ?" & _
        "  WHERE ADFadnr = " & mAD_FLD.ADFadnr & " AND ADFnr = " & mAD_FLD.ADFnr & " AND ADFpos = " & mAD_FLD.ADFpos

        Dim myCMD As New OleDb.OleDbCommand(strSQL, gCnn)
        ' Bound by position: the order of these adds must follow the ? marks in the SET list.
        myCMD.Parameters.AddWithValue("@ADFadnr", mAD_FLD.ADFadnr)
        myCMD.Parameters.AddWithValue("@ADFnr", mAD_FLD.ADFnr)
        myCMD.Parameters.AddWithValue("@ADFpos", mAD_FLD.ADFpos)
        myCMD.Parameters.AddWithValue("@ADFwert", If(mAD_FLD.ADFwert, ""))
        If OleCommand(myCMD, "AD_FLD") = False Then Return False
        Return True
errUpdate_AD_FLD:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update AD_FLD")
        Return False
    End Function

    Public Function Insert_AD_FLD(ByVal mAD_FLD As AD_FLD) As Boolean
        On Error GoTo errInsert_AD_FLD
        ' Replace_Az changes ADFwert on the caller's object before it is bound.
        Call Replace_Az(mAD_FLD)
        Dim myCMD As OleDb.OleDbCommand
        Dim strSQL As String = "INSERT INTO AD_FLD (ADFadnr, ADFnr, ADFpos, ADFwert) " & _
        "VALUES (?, ?, ?, ?)"

        myCMD = New OleDb.OleDbCommand(strSQL, gCnn)
        myCMD.Parameters.AddWithValue("@ADFadnr", mAD_FLD.ADFadnr)
        myCMD.Parameters.AddWithValue("@ADFnr", mAD_FLD.ADFnr)
        myCMD.Parameters.AddWithValue("@ADFpos", mAD_FLD.ADFpos)
        myCMD.Parameters.AddWithValue("@ADFwert", If(mAD_FLD.ADFwert, ""))
        If OleCommand(myCMD, "AD_FLD") = False Then Return False
        Return True
errInsert_AD_FLD:
        ' DupKeyError inspects the error text; a clash on the three-part key gets the specific
        ' message.
        If DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert AD_FLD")
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert AD_FLD")
        Return False
    End Function

    Public Function Read_AD_FLD(ByVal nADFadnr As Long, ByVal nADFnr As Long, ByVal nADFpos As Long) As AD_FLD
        Dim myRead As New AD_FLD
        On Error GoTo errRead_AD_FLD
        Dim strSQL As String = "SELECT * FROM AD_FLD WHERE ADFadnr = " & nADFadnr & " AND ADFnr = " & nADFnr & " AND ADFpos = " & nADFpos

        Dim myCMD As New OleDb.OleDbCommand(strSQL, gCnn)
        Dim myDR As OleDb.OleDbDataReader = myCMD.ExecuteReader
        ' Only the first row is read, and no match gives Nothing.
        myDR.Read()
        If myDR.HasRows Then
            myRead.ADFadnr = CLng(CheckDBNull(myDR.Item("ADFadnr"), enumObjectType.LngType))
            myRead.ADFnr = CLng(CheckDBNull(myDR.Item("ADFnr"), enumObjectType.LngType))
            myRead.ADFpos = CLng(CheckDBNull(myDR.Item("ADFpos"), enumObjectType.LngType))
            myRead.ADFwert = CStr(CheckDBNull(myDR.Item("ADFwert"), enumObjectType.StrType))
        Else
            myRead = Nothing
        End If
        myDR.Close()
        Return myRead
errRead_AD_FLD:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_AD_FLD")
        ' myDR is still Nothing if the error came before ExecuteReader returned, hence the check
        ' before closing.
        If myDR IsNot Nothing AndAlso Not myDR.IsClosed Then myDR.Close()
        Return Nothing
    End Function

    ''' <summary>
    ''' ADFwert is the only string field, so it is the only one whose double quotes become
    ''' apostrophes; the untyped parameter is reached by late binding.
    ''' </summary>
    Private Function Replace_Az(ByVal mAD_FLD) As AD_FLD
        mAD_FLD.ADFwert = Replace(mAD_FLD.ADFwert, """", "'")

        Return mAD_FLD
    End Function
    'Eigenschaften
    Public Property ADFadnr() As Long
        Get
            Return mADFadnr
        End Get
        Set(ByVal Value As Long)
            mADFadnr = Value
        End Set
    End Property

    Public Property ADFnr() As Long
        Get
            Return mADFnr
        End Get
        Set(ByVal Value As Long)
            mADFnr = Value
        End Set
    End Property

    Public Property ADFpos() As Long
        Get
            Return mADFpos
        End Get
        Set(ByVal Value As Long)
            mADFpos = Value
        End Set
    End Property

    Public Property ADFwert() As String
        Get
            Return mADFwert
        End Get
        Set(ByVal Value As String)
            mADFwert = Value
        End Set
    End Property

    'zusätzliche Helper-Properties
    Private m_FLDname As String
    ''' <summary>
    ''' The _FLD properties below are plain holders: Insert, Update and Read neither store nor fill
    ''' them, so whatever a caller puts in them lives only in memory and is lost on a fresh Read.
    ''' </summary>
    Public Property _FLDname() As String
        Get
            Return m_FLDname
        End Get
        Set(ByVal value As String)
            m_FLDname = value
        End Set
    End Property
    Private m_FLDsort As Long
    Public Property _FLDsort() As Long
        Get
            Return m_FLDsort
        End Get
        Set(ByVal value As Long)
            m_FLDsort = value
        End Set
    End Property
    Private m_FLDtyp As String
    Public Property _FLDtyp() As String
        Get
            Return m_FLDtyp
        End Get
        Set(ByVal value As String)
            m_FLDtyp = value
        End Set
    End Property
    Private m_FLDcodeart As String
    Public Property _FLDcodeart() As String
        Get
            Return m_FLDcodeart
        End Get
        Set(ByVal value As String)
            m_FLDcodeart = value
        End Set
    End Property
    Private m_FLDformat As String
    Public Property _FLDformat() As String
        Get
            Return m_FLDformat
        End Get
        Set(ByVal value As String)
            m_FLDformat = value
        End Set
    End Property
    Private m_FLDlaenge As Long
    Public Property _FLDlaenge() As Long
        Get
            Return m_FLDlaenge
        End Get
        Set(ByVal value As Long)
            m_FLDlaenge = value
        End Set
    End Property
    Private m_FLDdez As Long
    Public Property _FLDdez() As Long
        Get
            Return m_FLDdez
        End Get
        Set(ByVal value As Long)
            m_FLDdez = value
        End Set
    End Property

    ''' <summary>
    ''' Shared, so it can be called without an instance; it returns, as a string, the ADFnr of the
    ''' first row the database yields for the given ADFadnr, and with several rows that order is up
    ''' to the provider, as the query has no ORDER BY.
    ''' </summary>
    Public Shared Function GetF_ADFnr(ByVal nADFadnr As Long) As String
        Dim myCMD As OleDb.OleDbCommand
        Dim strSQL As String
        Dim myRead As Long = 0
        On Error GoTo errGet_ADemail
        strSQL = "Select ADFnr from AD_FLD WHERE ADFadnr = " & nADFadnr
        myCMD = New OleDb.OleDbCommand(strSQL, gCnn)
        Dim myDR As OleDb.OleDbDataReader = myCMD.ExecuteReader
        ' The loop body returns on its first pass, so at most one row is read.
        While myDR.Read
            myRead = CLng(CheckDBNull(myDR.Item("ADFnr"), enumObjectType.StrType))
            myDR.Close()
            Return myRead
        End While
        myDR.Close()
        ' Reached only when no row matched; myRead is still 0, so the result is "0".
        Return myRead
errGet_ADemail:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_ADemail")
        If myDR IsNot Nothing AndAlso Not myDR.IsClosed Then myDR.Close()
        ' An error also yields "0", so callers cannot tell a failure from a missing row by the
        ' result alone.
        Return "0"
    End Function

End Class
