' Maps one row of table MVERTRAG_AD, a pair of MVAvertragsnr and MVAadnr, to an object and writes
' it back with SQL built by string concatenation on the shared connection gCnn. Delete, update and
' insert each act on the record passed as a parameter, not on the instance they are called on.
' Each reports success as a Boolean after running its command through syFunktionen.OleCommand.
' _ADsubeU is never written to the table; MVERTRAG_ADListe fills it from the joined ADRESSE row.
Imports GCON
Imports GCON.syKonstanten

Public Class MVERTRAG_AD
    Private mMVAvertragsnr As Long
    Private mMVAadnr As Long
    Private m_ADsubeU As String
    ''' <summary>
    ''' Matches on both key columns, so only this one contract-address pair is removed, not the
    ''' contract's other rows. The numbers are concatenated without gAZ.
    ''' </summary>
    Function Delete_MVERTRAG_AD(mMVERTRAG_AD As MVERTRAG_AD) As Boolean
        On Error GoTo Err_Del
        Dim Command As OleDb.OleDbCommand

        Dim sSql = "DELETE FROM MVERTRAG_AD WHERE MVAvertragsnr = " &
            mMVERTRAG_AD.MVAvertragsnr & " AND MVAadnr = " &
       mMVERTRAG_AD.MVAadnr
        Command = New OleDb.OleDbCommand(sSql, gCnn)

        If Not syFunktionen.OleCommand(Command, "MVERTRAG_AD") Then
            Return False
        End If
        ' Returning here keeps the normal path from falling through into the Err_Del handler
        ' below.
        Return True

Err_Del:
        MsgBox(CStr(Err.Number) & " " & Err.Description, vbOKOnly + vbCritical +
            vbApplicationModal + vbDefaultButton1, "Fehler in Delete_MVERTRAG_AD")
        Return False
    End Function
    Function Update_MVERTRAG_AD(mMVERTRAG_AD As MVERTRAG_AD) As Boolean
        Dim Command As OleDb.OleDbCommand
        Dim cMVERTRAG_AD As New MVERTRAG_AD

        On Error GoTo Err_Update
        ' SET wraps each value in gAZ, while WHERE uses the bare numbers. Both parts read the same
        ' two properties of mMVERTRAG_AD.
        Dim sSql = "UPDATE MVERTRAG_AD set MVAvertragsnr = " &
               gAZ & mMVERTRAG_AD.MVAvertragsnr & gAZ & ", " &
            "MVAadnr = " &
            gAZ & mMVERTRAG_AD.MVAadnr & gAZ &
            "  WHERE MVAvertragsnr = " & mMVERTRAG_AD.MVAvertragsnr & " AND MVAadnr = " & mMVERTRAG_AD.MVAadnr

        Command = New OleDb.OleDbCommand(sSql, gCnn)

        If Not syFunktionen.OleCommand(Command, "MVERTRAG_AD") Then
            Return False
        Else
            Return True
        End If

Err_Update:
        MsgBox(CStr(Err.Number) & " " & Err.Description, vbOKOnly + vbCritical +
           vbApplicationModal + vbDefaultButton1, "Fehler in Update MVERTRAG_AD")
        Return False
    End Function

    Function Insert_MVERTRAG_AD(mMVERTRAG_AD As MVERTRAG_AD) As Boolean
        On Error GoTo Err_Insert
        Dim Command As OleDb.OleDbCommand
        Dim sSql = "INSERT INTO MVERTRAG_AD (MVAvertragsnr, MVAadnr) " & "VALUES (" &
            gAZ & mMVERTRAG_AD.MVAvertragsnr & gAZ & ", " &
        gAZ & mMVERTRAG_AD.MVAadnr & gAZ & ")"

        Command = New OleDb.OleDbCommand(sSql, gCnn)

        If Not syFunktionen.OleCommand(Command, "MVERTRAG_AD") Then
            Return False
        Else
            Return True
        End If

Err_Insert:
        ' DupKeyError recognises a duplicate key from the message text; that case returns False
        ' with no message box. Every other error is shown to the user before returning False.
        If syFunktionen.DupKeyError(Err.Description) Then
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description,
               vbOKOnly + vbCritical +
               vbApplicationModal + vbDefaultButton1, "Fehler in Insert MVERTRAG_AD")
            Return False
        End If
    End Function

    Property MVAvertragsnr As Long
        Get
            Return mMVAvertragsnr
        End Get
        Set(value As Long)
            mMVAvertragsnr = value
        End Set
    End Property

    Property MVAadnr As Long
        Get
            Return mMVAadnr
        End Get
        Set(value As Long)
            mMVAadnr = value
        End Set
    End Property

    ''' <summary>
    ''' Holds ADRESSE.ADsube, read through the AD1sube alias when the list loads; no statement in
    ''' this class reads or writes it.
    ''' </summary>
    Property _ADsubeU As String
        Get
            Return m_ADsubeU
        End Get
        Set(value As String)
            m_ADsubeU = value
        End Set
    End Property
End Class
