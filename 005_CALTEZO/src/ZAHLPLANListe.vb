Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class ZAHLPLANListe
    ''' <summary>
    ''' Maps a running row number (Long, starting at 1 in read order) to the ZAHLPLAN record read
    ''' for that row.
    ''' </summary>
    Dim lstZAHLPLAN As SortedList                 'Liste Key Zeile 1000, Klasse

    Public Sub New()
        lstZAHLPLAN = New SortedList
    End Sub

    ''' <summary>
    ''' Builds the query by inserting gSQLlimit between SELECT and * and appending gSQLwhere, so
    ''' both must be complete SQL fragments; it runs on the shared gCnn connection.
    ''' </summary>
    Public Sub Load_ZAHLPLAN_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim i As Long
        Dim Record As ZAHLPLAN
        Dim cmd As OleDb.OleDbCommand
        Dim rs As OleDb.OleDbDataReader
        Dim SQL As String

        ' Clearing first makes each load replace the earlier contents; if an error occurs, rows
        ' read before it stay in the list.
        lstZAHLPLAN.Clear()

        On Error GoTo ERR_Load_ZAHLPLAN

        SQL = "SELECT " & gSQLlimit & " * FROM ZAHLPLAN " & gSQLwhere
        cmd = New OleDb.OleDbCommand(SQL, gCnn)
        rs = cmd.ExecuteReader

        While rs.Read
            'Variablen füllen
            i = i + 1
            Record = New ZAHLPLAN

            Record.ZPKzpname = CheckDBNull(rs!ZPKzpname, enumObjectType.StrType)
            Record.ZPKbezeichnung = CheckDBNull(rs!ZPKbezeichnung, enumObjectType.StrType)
            Record.ZPKland = CheckDBNull(rs!ZPKland, enumObjectType.StrType)
            Record.ZPKgrundlage = CheckDBNull(rs!ZPKgrundlage, enumObjectType.StrType)
            Record.ZPKvorlagedokument = CheckDBNull(rs!ZPKvorlagedokument, enumObjectType.StrType)
            Record.ZPKbemerkung = CheckDBNull(rs!ZPKbemerkung, enumObjectType.StrType)
            Record.ZPKsort = CheckDBNull(rs!ZPKsort, enumObjectType.LngType)
            Record.ZPKloek = CheckDBNull(rs!ZPKloek, enumObjectType.StrType)
            Record.ZPKaeda = CheckDBNull(rs!ZPKaeda, enumObjectType.DatTimeType)
            Record.ZPKaeuser = CheckDBNull(rs!ZPKaeuser, enumObjectType.StrType)
            Record.ZPKerda = CheckDBNull(rs!ZPKerda, enumObjectType.DatTimeType)
            Record.ZPKeruser = CheckDBNull(rs!ZPKeruser, enumObjectType.StrType)

            lstZAHLPLAN.Add(i, Record)
        End While
        rs.Close()

        Exit Sub

ERR_Load_ZAHLPLAN:
        ' rs is still Nothing when ExecuteReader itself failed, so it is checked before closing.
        If Not rs Is Nothing AndAlso Not rs.IsClosed Then rs.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ZAHLPLAN")
    End Sub

    Public Function Get_ZAHLPLAN(ByVal mZPKzpname As Long) As ZAHLPLAN
        Try
            ' Looks up the row-number key from the load, not a column value; for example, 1
            ' returns the first record read.
            Get_ZAHLPLAN = lstZAHLPLAN(mZPKzpname)
        Catch
            Get_ZAHLPLAN = Nothing
        End Try
    End Function

    Property Count_ZAHLPLAN() As Long
        Get
            ' Returns the number of loaded rows, and the setter ignores any assigned value.
            Count_ZAHLPLAN = lstZAHLPLAN.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
