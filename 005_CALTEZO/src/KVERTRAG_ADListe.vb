Imports System.Data.OleDb
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Public Class KVERTRAG_ADListe
    ''' <summary>
    ''' Holds the loaded records keyed by their 1-based read position, not by any column value.
    ''' </summary>
    Private lstKVERTRAG_AD As SortedList


    Public Sub New()
        lstKVERTRAG_AD = New SortedList()
    End Sub
    ''' <summary>
    ''' Empties the list, then fills it from one query. gSQLlimit is placed between SELECT and the
    ''' column list, and gSQLwhere is appended after the join's trailing space, so it must bring its
    ''' own keyword.
    ''' </summary>
    Public Sub Load_KVERTRAG_AD_Liste(gSQLlimit As String, gSQLwhere As String)
        Dim KVERTRAG_AD As KVERTRAG_AD
        Dim index As Long = 0
        Dim command As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader
        lstKVERTRAG_AD.Clear()

        On Error GoTo Fehler

        ' The LEFT JOIN keeps links whose KVAadnr has no ADRESSE row. AD1sube is then null, and
        ' CheckDBNull converts it before it is stored in _ADsubeU.
        Dim sql As String = "SELECT " & gSQLlimit & " KVERTRAG_AD.*, ADRESSE.ADsube as AD1sube " _
        & " FROM KVERTRAG_AD LEFT JOIN ADRESSE ON KVERTRAG_AD.KVAadnr = ADRESSE.ADadnr " _
                            & gSQLwhere


        command = New OleDb.OleDbCommand(sql, gCnn)
        reader = command.ExecuteReader

        Do While reader.Read()
            ' Keys run 1, 2, 3 in read order.
            index = index + 1
            KVERTRAG_AD = New KVERTRAG_AD()
            KVERTRAG_AD.KVAvertragsnr = CheckDBNull(reader("KVAvertragsnr"), enumObjectType.TypeLong)
            KVERTRAG_AD.KVAadnr = CheckDBNull(reader("KVAadnr"), enumObjectType.TypeLong)
            KVERTRAG_AD._ADsubeU = CheckDBNull(reader("AD1sube"), enumObjectType.TypeString)

            lstKVERTRAG_AD.Add(index, KVERTRAG_AD)
        Loop

        reader.Close()
        Exit Sub

Fehler:
        ' The reader is still Nothing if the error came before ExecuteReader returned. Rows added
        ' before the error stay in the list.
        If Not reader Is Nothing AndAlso Not reader.IsClosed Then reader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_KVERTRAG_AD")
    End Sub


    ''' <summary>
    ''' The argument is used as a read position: passing 3 returns the third row loaded, whatever
    ''' its contract number. A key that is not present yields Nothing.
    ''' </summary>
    Public Function Get_KVERTRAG_AD(mKVAvertragsnr As Long) As KVERTRAG_AD

        Try
            Get_KVERTRAG_AD = CType(lstKVERTRAG_AD.Item(mKVAvertragsnr), KVERTRAG_AD)

        Catch
            Get_KVERTRAG_AD = Nothing
        End Try
    End Function
    Public Property Count_KVERTRAG_AD() As Long
        Get
            Count_KVERTRAG_AD = lstKVERTRAG_AD.Count
        End Get
        Set(value As Long)

        End Set
    End Property
End Class
