' Reads rows of the ZREPORT1 table into an in-memory SortedList and offers lookup and a count over
' it. Load_ZREPORT1_Liste must run first: it clears the list, runs the query on the shared
' connection gCnn and builds one ZREPORT1 per row. Get_ZREPORT1 and Count_ZREPORT1 then read from
' that list.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class ZREPORT1Liste
    ''' <summary>
    ''' Keys are the 1-based Long row positions assigned during loading, and the values are the
    ''' ZREPORT1 records.
    ''' </summary>
    Dim lstZREPORT1 As SortedList = New SortedList

    Public Sub Load_ZREPORT1_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim iCount As Long
        ' Each load replaces earlier contents; if an error occurs, rows added before it stay in
        ' the list.
        lstZREPORT1.Clear()
        On Error GoTo Err_

        Dim mZREPORT1 As ZREPORT1
        Dim _sql As String
        ' gSQLlimit is inserted as raw text between SELECT and *, and gSQLwhere after the table
        ' name; e.g. "TOP 5" and "WHERE Herkunft = 3" give SELECT TOP 5 * FROM ZREPORT1 WHERE
        ' Herkunft = 3.
        _sql = "SELECT " & gSQLlimit & " * FROM ZREPORT1 " & gSQLwhere
        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(_sql, gCnn)
        Dim rdr As OleDb.OleDbDataReader = cmd.ExecuteReader()
        Do While rdr.Read()
            iCount = iCount + 1
            mZREPORT1 = New ZREPORT1
            ' Each column goes through CheckDBNull with its target type: Herkunft is read as a
            ' Long, while V01 to V12 and Total are read as strings.
            mZREPORT1.Herkunft = CheckDBNull(rdr("Herkunft"), GCON.syKonstanten.enumObjectType.CLng)
            mZREPORT1.V01 = CheckDBNull(rdr("V01"), GCON.syKonstanten.enumObjectType.CStr)
            mZREPORT1.V02 = CheckDBNull(rdr("V02"), GCON.syKonstanten.enumObjectType.CStr)
            mZREPORT1.V03 = CheckDBNull(rdr("V03"), GCON.syKonstanten.enumObjectType.CStr)
            mZREPORT1.V04 = CheckDBNull(rdr("V04"), GCON.syKonstanten.enumObjectType.CStr)
            mZREPORT1.V05 = CheckDBNull(rdr("V05"), GCON.syKonstanten.enumObjectType.CStr)
            mZREPORT1.V06 = CheckDBNull(rdr("V06"), GCON.syKonstanten.enumObjectType.CStr)
            mZREPORT1.V07 = CheckDBNull(rdr("V07"), GCON.syKonstanten.enumObjectType.CStr)
            mZREPORT1.V08 = CheckDBNull(rdr("V08"), GCON.syKonstanten.enumObjectType.CStr)
            mZREPORT1.V09 = CheckDBNull(rdr("V09"), GCON.syKonstanten.enumObjectType.CStr)
            mZREPORT1.V10 = CheckDBNull(rdr("V10"), GCON.syKonstanten.enumObjectType.CStr)
            mZREPORT1.V11 = CheckDBNull(rdr("V11"), GCON.syKonstanten.enumObjectType.CStr)
            mZREPORT1.V12 = CheckDBNull(rdr("V12"), GCON.syKonstanten.enumObjectType.CStr)
            mZREPORT1.Total = CheckDBNull(rdr("Total"), GCON.syKonstanten.enumObjectType.CStr)
            ' Keying by the running counter keeps query order, and rows with equal Herkunft values
            ' cannot collide.
            lstZREPORT1.Add(iCount, mZREPORT1)
        Loop
        rdr.Close()

Exit_:
        Exit Sub
Err_:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ZREPORT1")
        Resume Exit_
    End Sub

    Public Function Get_ZREPORT1(ByVal mHerkunft As Long) As ZREPORT1
        Try
            ' The lookup key is the row position from loading, not the Herkunft column, so 1
            ' returns the first row read; a missing key or any lookup exception yields Nothing.
            Get_ZREPORT1 = lstZREPORT1.Item(mHerkunft)
        Catch ex As Exception
            Get_ZREPORT1 = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Read-only in effect, since the setter discards any assigned value.
    ''' </summary>
    Public Property Count_ZREPORT1() As Long
        Get
            Count_ZREPORT1 = lstZREPORT1.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property


End Class
