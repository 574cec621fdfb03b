Imports GCON.syFunktionen
Imports GCON.syKonstanten
''' <summary>
''' One row of the KVERTRAG_AD table, pairing a KVAvertragsnr with a KVAadnr. The Delete, Update and
''' Insert methods read the record passed to them rather than their own fields, so any instance can
''' act on any record.
''' </summary>
Public Class KVERTRAG_AD
    ' Private members
    Private mKVAvertragsnr As Long
    Private mKVAadnr As Long
    ''' <summary>
    ''' Not written by Insert or Update; KVERTRAG_ADListe fills it from the joined ADRESSE.ADsube
    ''' column (selected as AD1sube) when loading.
    ''' </summary>
    Private m_ADsubeU As String

    ' Default Constructor
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Deletes the row that matches both numeric keys of the given record; the numbers are put into
    ''' the SQL text without gAZ around them.
    ''' </summary>
    Public Function Delete_KVERTRAG_AD(mKVERTRAG_AD As KVERTRAG_AD) As Boolean
        On Error GoTo Fehler

        Dim sql As String = "DELETE " & _
            "FROM KVERTRAG_AD " & _
            "WHERE KVAvertragsnr = " & mKVERTRAG_AD.KVAvertragsnr & " " & _
            "AND KVAadnr = " & mKVERTRAG_AD.KVAadnr

        Dim command As OleDb.OleDbCommand
        command = New OleDb.OleDbCommand(sql, gCnn)

        ' A False from OleCommand is passed straight back with no message here; runtime errors
        ' instead jump to Fehler, which shows the error number and text and also returns False.
        If OleCommand(command, "KVERTRAG_AD") = False Then
            Return False
        End If

        Return True

Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_KVERTRAG_AD")
        Return False
    End Function
    Public Function Update_KVERTRAG_AD(mKVERTRAG_AD As KVERTRAG_AD) As Boolean
        Dim command As OleDb.OleDbCommand
        Dim sql As String
        Dim neuKVERTRAG_AD As New KVERTRAG_AD

        On Error GoTo Fehler

        ' Values in the SET part are wrapped in gAZ, while the WHERE part compares bare numbers,
        ' and both parts take their values from the same record.
        sql = "UPDATE KVERTRAG_AD " & _
          "set KVAvertragsnr = " & gAZ & mKVERTRAG_AD.KVAvertragsnr & gAZ & ", " & _
          "KVAadnr = " & gAZ & mKVERTRAG_AD.KVAadnr & gAZ & "  " & _
          "WHERE KVAvertragsnr = " & mKVERTRAG_AD.KVAvertragsnr & " AND KVAadnr = " & mKVERTRAG_AD.KVAadnr

        command = New OleDb.OleDbCommand(sql, gCnn)

        If OleCommand(command, "KVERTRAG_AD") = False Then
            Return False
        End If

        Return True

Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update KVERTRAG_AD")
        Return False
    End Function
    Public Function Insert_KVERTRAG_AD(mKVERTRAG_AD As KVERTRAG_AD) As Boolean
        On Error GoTo Fehler

        ' Both key values are wrapped in gAZ, as in the SET part of Update.
        Dim sql As String = "INSERT INTO KVERTRAG_AD " & _
            "(KVAvertragsnr, KVAadnr) " & _
            "VALUES " & _
            "(" & gAZ & mKVERTRAG_AD.KVAvertragsnr & gAZ & ", " & _
            gAZ & mKVERTRAG_AD.KVAadnr & gAZ & ")"
        Dim command As OleDb.OleDbCommand
        command = New OleDb.OleDbCommand(sql, gCnn)

        If OleCommand(command, "KVERTRAG_AD") = False Then
            Return False
        End If

        Return True

Fehler:
        ' Errors that DupKeyError recognises from the description return False without a message
        ' box, so inserting an existing pair fails silently; every other error is shown before
        ' returning False.
        If DupKeyError(Err.Description) Then
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert KVERTRAG_AD")
        Return False
    End Function
    ' Public Properties
    Public Property KVAvertragsnr() As Long
        Get
            KVAvertragsnr = mKVAvertragsnr
        End Get
        Set(ByVal Value As Long)
            mKVAvertragsnr = Value
        End Set
    End Property
    Public Property KVAadnr() As Long
        Get
            KVAadnr = mKVAadnr
        End Get
        Set(ByVal Value As Long)
            mKVAadnr = Value
        End Set
    End Property
    Public Property _ADsubeU() As String
        Get
            _ADsubeU = m_ADsubeU
        End Get
        Set(ByVal Value As String)
            m_ADsubeU = Value
        End Set
    End Property

End Class
