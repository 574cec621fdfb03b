' Maps rows of the MAENGEL_AD table, each pairing an MNAid with an MNAadnr, to objects and writes
' them back. Each data method builds a SQL string from the passed object's properties, runs it on
' the shared connection gCnn through OleCommand, and returns that call's success as a Boolean. A
' run-time error jumps to Errlabel, which shows a message box and returns False.
Imports GCON

Public Class MAENGEL_AD
    'PropertyInstanz MNAid
    Private mMNAid As Long
    'PropertyInstanz MNAadnr
    Private mMNAadnr As Long
    'PropertyInstanz ADsubeU
    Private m_ADsubeU As String

    ''' <summary>
    ''' The row is matched on both MNAid and MNAadnr, so only that exact pair is removed; here the
    ''' values are concatenated without gAZ.
    ''' </summary>
    Public Function Delete_MAENGEL_AD(ByVal mMAENGEL_AD As MAENGEL_AD) As Boolean
        On Error GoTo Errlabel
        Dim strSQL As String = "DELETE FROM MAENGEL_AD WHERE MNAid = " & mMAENGEL_AD.MNAid & " AND MNAadnr = " & mMAENGEL_AD.MNAadnr
        Dim OleDbCom As New OleDb.OleDbCommand(strSQL, gCnn)
        ' The Boolean from OleCommand is passed straight back to the caller.
        If OleCommand(OleDbCom, "MAENGEL_AD") = False Then
            Return False
        Else
            Return True
        End If
Errlabel:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_MAENGEL_AD")
        Return False
    End Function

    Public Function Update_MAENGEL_AD(ByVal mMAENGEL_AD As MAENGEL_AD) As Boolean
        Dim objMAENGEL_AD As New MAENGEL_AD
        Dim strSQL As String
        Dim OleDbCom As OleDb.OleDbCommand
        On Error GoTo Errlabel
        ' The row is found by the MNAid and MNAadnr pair in the WHERE clause, while the SET values
        ' are wrapped in gAZ and taken from the same object.
        strSQL = "UPDATE MAENGEL_AD set MNAid = " & gAZ & mMAENGEL_AD.MNAid & gAZ & ", MNAadnr = " & gAZ & mMAENGEL_AD.MNAadnr & gAZ & "  WHERE MNAid = " & mMAENGEL_AD.MNAid & " AND MNAadnr = " & mMAENGEL_AD.MNAadnr
        OleDbCom = New OleDb.OleDbCommand(strSQL, gCnn)
        If OleCommand(OleDbCom, "MAENGEL_AD") = False Then
            Return False
        Else
            Return True
        End If
Errlabel:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MAENGEL_AD")
        Return False
    End Function

    Public Function Insert_MAENGEL_AD(ByVal mMAENGEL_AD As MAENGEL_AD) As Boolean
        On Error GoTo Errlabel
        ' Only MNAid and MNAadnr are written, so _ADsubeU never reaches the table through this
        ' class.
        Dim strSQL As String = "INSERT INTO MAENGEL_AD (MNAid, MNAadnr) " & "VALUES (" & gAZ & mMAENGEL_AD.MNAid & gAZ & ", " & gAZ & mMAENGEL_AD.MNAadnr & gAZ & ")"
        Dim OleDbCom As New OleDb.OleDbCommand(strSQL, gCnn)
        If OleCommand(OleDbCom, "MAENGEL_AD") = False Then
            Return False
        Else
            Return True
        End If
Errlabel:
        ' When DupKeyError judges the error text to be a duplicate key, False is returned with no
        ' message box, so inserting an existing pair just yields False.
        If DupKeyError(Err.Description) Then
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert MAENGEL_AD")
        Return False
    End Function

    Public Property MNAid() As Long
        Get
            Return mMNAid
        End Get
        Set(ByVal Value As Long)
            mMNAid = Value
        End Set
    End Property

    Public Property MNAadnr() As Long
        Get
            Return mMNAadnr
        End Get
        Set(ByVal Value As Long)
            mMNAadnr = Value
        End Set
    End Property

#Region "CU Felder - 04.03.2010 12:21 Anfang"
    ''' <summary>
    ''' Filled by MAENGEL_ADListe from the joined ADRESSE.ADsube column; Insert, Update and Delete
    ''' ignore it.
    ''' </summary>
    Public Property _ADsubeU() As String
        Get
            Return m_ADsubeU
        End Get
        Set(ByVal Value As String)
            m_ADsubeU = Value
        End Set
    End Property
#End Region

End Class
