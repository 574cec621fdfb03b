' Represents one folder row of the DOKFLR table, keyed by project number and folder id, with a
' parent folder id, and reads and writes that table. Insert, update and delete build SQL from the
' passed instance and send it through OleCommand on the shared connection gCnn. Read_DOKFLR
' returns a new instance or Nothing. Insert and update first pass the instance through Replace_Az,
' which changes its name in place before the name is bound as a parameter. The four database
' methods report errors by message box instead of raising them.
Imports GCON.syKonstanten
Imports GCON.syFunktionen


Public Class DOKFLR

#Region "Eigenschaften"

    ''' <summary>
    ''' Nothing assigned to a Long yields 0, so a fresh instance has project number, id and parent 0
    ''' and a Nothing name.
    ''' </summary>
    Private mFLRprojektnr As Long = Nothing
    Private mFLRid As Long = Nothing
    Private mFLRbezeichnung As String = Nothing
    Private mFLRparent As Long = Nothing
    ''' <summary>
    ''' These hold the parent folder's id and name; no method here reads or sets them, and
    ''' DOKFLRListe fills them from its self-join.
    ''' </summary>
    Private m_FLRid As Long = Nothing
    Private m_FLRbezeichnung As String = Nothing


    Public Property FLRprojektnr() As Long
        Get
            Return mFLRprojektnr
        End Get
        Set(ByVal value As Long)
            mFLRprojektnr = value
        End Set
    End Property

    Public Property FLRid() As Long
        Get
            Return mFLRid
        End Get
        Set(ByVal value As Long)
            mFLRid = value
        End Set
    End Property

    Public Property FLRbezeichnung() As String
        Get
            Return mFLRbezeichnung
        End Get
        Set(ByVal value As String)
            mFLRbezeichnung = value
        End Set
    End Property

    Public Property FLRparent() As Long
        Get
            Return mFLRparent
        End Get
        Set(ByVal value As Long)
            mFLRparent = value
        End Set
    End Property

    Public Property _FLRid() As Long
        Get
            Return m_FLRid
        End Get
        Set(ByVal value As Long)
            m_FLRid = value
        End Set
    End Property
    Public Property _FLRbezeichnung() As String
        Get
            Return m_FLRbezeichnung
        End Get
        Set(ByVal value As String)
            m_FLRbezeichnung = value
        End Set
    End Property

#End Region

#Region "Funktionen"



    ''' <summary>
    ''' Returns True only when OleCommand reports success; a failure there or a raised error leaves
    ''' the default False.
    ''' </summary>
    Public Function Delete_DOKFLR(ByVal mDOKFLR As DOKFLR) As Boolean
        Dim Cmd As OleDb.OleDbCommand
        Dim strSQL As String

        On Error GoTo ErrHandler

        strSQL = "DELETE FROM DOKFLR" & " WHERE FLRprojektnr = " & mDOKFLR.FLRprojektnr & "AND FLRid = " & mDOKFLR.FLRid

        Cmd = New OleDb.OleDbCommand(strSQL, gCnn)
        If Not OleCommand(Cmd, "DOKFLR") Then
            Exit Function
        End If

        Delete_DOKFLR = True
        Exit Function
ErrHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_DOKFLR")
        Exit Function
    End Function

    ''' <summary>
    ''' The WHERE clause uses the same instance's project number and id that the SET clause writes,
    ''' so this method cannot change those key columns: a changed FLRid targets the row with the new
    ''' id.
    ''' </summary>
    Public Function Update_DOKFLR(ByVal mDOKFLR As DOKFLR) As Boolean
        Dim Cmd As OleDb.OleDbCommand
        Dim strSQL As String
        Dim xDOKFLR As New DOKFLR
        On Error GoTo ErrHandler

        ' Alters the caller's object: double quotes in FLRbezeichnung become single quotes, and
        ' this stays after the call returns.
        Replace_Az(mDOKFLR)

        strSQL = "UPDATE DOKFLR " & "set " &
                "FLRprojektnr = " & gAZ & mDOKFLR.FLRprojektnr & gAZ & ", " &
                "FLRid = " & gAZ & mDOKFLR.FLRid & gAZ & ", " &
                "FLRbezeichnung = ?, " &
                "FLRparent = " & gAZ & mDOKFLR.FLRparent & gAZ & "  " &
                "WHERE FLRprojektnr = " & mDOKFLR.FLRprojektnr & "AND FLRid = " & mDOKFLR.FLRid


        Cmd = New OleDb.OleDbCommand(strSQL, gCnn)
        ' OleDb binds the ? placeholder by position, not by the given name; the If supplies an
        ' empty string when the name is Nothing.
        Cmd.Parameters.AddWithValue("@FLRbezeichnung", If(mDOKFLR.FLRbezeichnung, String.Empty))
        If Not OleCommand(Cmd, "DOKFLR") Then
            Exit Function
        End If


        Update_DOKFLR = True
        Exit Function
ErrHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update DOKFLR")
        Exit Function
    End Function

    Public Function Insert_DOKFLR(ByVal mDOKFLR As DOKFLR) As Boolean
        Dim Cmd As OleDb.OleDbCommand
        Dim strSQL As String

        On Error GoTo ErrHandler

        Replace_Az(mDOKFLR)

        strSQL = "INSERT INTO DOKFLR (FLRprojektnr, FLRid, FLRbezeichnung, FLRparent) " &
                                             "VALUES (" & gAZ & mDOKFLR.FLRprojektnr & gAZ & ", " &
                                                         gAZ & mDOKFLR.FLRid & gAZ & ", " &
                                                         "?, " &
                                                         gAZ & mDOKFLR.FLRparent & gAZ & ")"
        Cmd = New OleDb.OleDbCommand(strSQL, gCnn)
        Cmd.Parameters.AddWithValue("@FLRbezeichnung", If(mDOKFLR.FLRbezeichnung, String.Empty))
        If Not OleCommand(Cmd, "DOKFLR") Then
            Exit Function
        End If

        Insert_DOKFLR = True
        Exit Function
ErrHandler:
        ' DupKeyError inspects the error text to tell a duplicate key from other failures; in both
        ' cases the result stays False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert DOKFLR")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert DOKFLR")
        End If

        Exit Function
    End Function

    ''' <summary>
    ''' Returns Nothing both when no row matches and when an error occurs, so callers cannot tell
    ''' the two apart.
    ''' </summary>
    Public Function Read_DOKFLR(ByVal nFLRprojektnr As Long, ByVal nFLRid As Long) As DOKFLR

        Dim Cmd As OleDb.OleDbCommand
        Dim Reader As OleDb.OleDbDataReader
        Dim strSQL As String

        Dim mDOKFLR As New DOKFLR

        On Error GoTo ErrHandler

        strSQL = "SELECT * FROM DOKFLR" & " WHERE FLRprojektnr = " & nFLRprojektnr & " AND " & "FLRid = " & nFLRid

        Cmd = New OleDb.OleDbCommand(strSQL, gCnn)
        Reader = Cmd.ExecuteReader()
        Reader.Read()

        ' HasRows is checked after Read, so with no matching row no column is read.
        If Reader.HasRows Then
            mDOKFLR.FLRprojektnr = CheckDBNull(Reader!FLRprojektnr, enumObjectType.LngType)
            mDOKFLR.FLRid = CheckDBNull(Reader!FLRid, enumObjectType.LngType)
            mDOKFLR.FLRbezeichnung = CheckDBNull(Reader!FLRbezeichnung, enumObjectType.StrType)
            mDOKFLR.FLRparent = CheckDBNull(Reader!FLRparent, enumObjectType.LngType)
        Else
            mDOKFLR = Nothing
        End If
        Reader.Close()

        Return (mDOKFLR)

ErrHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_DOKFLR")
        Return (Nothing)

    End Function

    ''' <summary>
    ''' The Object parameter makes the property access late-bound; the same instance is changed and
    ''' returned cast to DOKFLR.
    ''' </summary>
    Private Function Replace_Az(ByVal mDOKFLR As Object) As DOKFLR
        'Replace von Anführungszeichen in Unterfunktion!!

        mDOKFLR.FLRbezeichnung = Replace(mDOKFLR.FLRbezeichnung, Chr(34), Chr(39))

        Replace_Az = CType(mDOKFLR, DOKFLR)

    End Function

#End Region

End Class
