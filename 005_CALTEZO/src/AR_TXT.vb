Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports System.Data.OleDb
Imports GCON
Public Class AR_POSListe

    ''' <summary>
    ''' Keys are the Long load counter (1, 2, 3 …) in read order, not invoice numbers, so a position
    ''' is looked up by its place in the last load.
    ''' </summary>
    Private lstAR_POS As New SortedList

    ''' <summary>
    ''' gSQLlimit goes verbatim between SELECT and *, and gSQLwhere verbatim after the table name,
    ''' so it must carry its own WHERE keyword; e.g. ("", "WHERE ARParechnungsnr = 5") gives "SELECT
    ''' * FROM AR_POS WHERE ARParechnungsnr = 5".
    ''' </summary>
    Public Sub Load_AR_POS_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        On Error GoTo errLbl
        Dim mAR_POS As AR_POS
        Dim mCmd As OleDbCommand

        Dim mRecSet As OleDbDataReader
        Dim gSQL As String
        Dim l As Long

        ' Clearing first makes a second load replace the previous rows rather than append to them,
        ' which also keeps the keys starting at 1.
        lstAR_POS.Clear()

        gSQL = "SELECT " & gSQLlimit & " * FROM AR_POS " & gSQLwhere
        mCmd = New OleDbCommand(gSQL, gCnn)
        mRecSet = mCmd.ExecuteReader

        Do While mRecSet.Read
            ' l starts at 0, so the first row gets key 1 and the keys stay gap-free up to
            ' Count_AR_POS.
            l = l + 1
            mAR_POS = New AR_POS
            mAR_POS.ARParechnungsnr = CheckDBNull(mRecSet("ARParechnungsnr"), enumObjectType.TYPElng)
            mAR_POS.ARParechnungspos = CheckDBNull(mRecSet("ARParechnungspos"), enumObjectType.TYPElng)
            mAR_POS.ARPpositionsart = CheckDBNull(mRecSet("ARPpositionsart"), enumObjectType.TYPEstr)
            mAR_POS.ARPtext = CheckDBNull(mRecSet("ARPtext"), enumObjectType.TYPEstr)
            mAR_POS.ARPmwstkz = CheckDBNull(mRecSet("ARPmwstkz"), enumObjectType.TYPEint)
            mAR_POS.ARPnetto = CheckDBNull(mRecSet("ARPnetto"), enumObjectType.TYPEcur)
            mAR_POS.ARPmwst = CheckDBNull(mRecSet("ARPmwst"), enumObjectType.TYPEcur)
            mAR_POS.ARPbrutto = CheckDBNull(mRecSet("ARPbrutto"), enumObjectType.TYPEcur)
            mAR_POS.ARPnettoEM = CheckDBNull(mRecSet("ARPnettoEM"), enumObjectType.TYPEcur)
            mAR_POS.ARPmwstEM = CheckDBNull(mRecSet("ARPmwstEM"), enumObjectType.TYPEcur)
            mAR_POS.ARPbruttoEM = CheckDBNull(mRecSet("ARPbruttoEM"), enumObjectType.TYPEcur)
            mAR_POS.ARPanteilproz = CheckDBNull(mRecSet("ARPanteilproz"), enumObjectType.TYPEcur)
            mAR_POS.ARPzahlbetrag = CheckDBNull(mRecSet("ARPzahlbetrag"), enumObjectType.TYPEcur)
            mAR_POS.ARPzahldatum = CheckDBNull(mRecSet("ARPzahldatum"), enumObjectType.TYPEdate)
            mAR_POS.ARPzinstage = CheckDBNull(mRecSet("ARPzinstage"), enumObjectType.TYPElng)
            mAR_POS.ARPanzahl = CheckDBNull(mRecSet("ARPanzahl"), enumObjectType.TYPEcur)
            mAR_POS.ARPmeh = CheckDBNull(mRecSet("ARPmeh"), enumObjectType.TYPEstr)
            mAR_POS.ARPpreis = CheckDBNull(mRecSet("ARPpreis"), enumObjectType.TYPEcur)
            mAR_POS.ARPkzEM = CheckDBNull(mRecSet("ARPkzEM"), enumObjectType.TYPEstr)
            mAR_POS.ARPkzth = CheckDBNull(mRecSet("ARPkzth"), enumObjectType.TYPEstr)
            mAR_POS.ARPloek = CheckDBNull(mRecSet("ARPloek"), enumObjectType.TYPEstr)
            mAR_POS.ARPaeda = CheckDBNull(mRecSet("ARPaeda"), enumObjectType.TYPEdate)
            mAR_POS.ARPaeuser = CheckDBNull(mRecSet("ARPaeuser"), enumObjectType.TYPEstr)
            mAR_POS.ARPerda = CheckDBNull(mRecSet("ARPerda"), enumObjectType.TYPEdate)
            mAR_POS.ARPeruser = CheckDBNull(mRecSet("ARPeruser"), enumObjectType.TYPEstr)


            ' The key is a Long, and Get_AR_POS takes a Long, so lookups compare like with like in
            ' the SortedList.
            lstAR_POS.Add(l, mAR_POS)
        Loop
        mRecSet.Close()
        Exit Sub
' The reader is closed only if it was opened; rows added before the failure stay in the list.
errLbl:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Load_AR_POS")
        If Not mRecSet Is Nothing AndAlso Not mRecSet.IsClosed Then mRecSet.Close()
    End Sub


    ''' <summary>
    ''' The argument is the running key from the load, despite its name; a key outside 1 to the
    ''' count yields Nothing rather than an exception.
    ''' </summary>
    Public Function Get_AR_POS(ByVal mARParechnungsnr As Long) As AR_POS
        Try
            Get_AR_POS = lstAR_POS.Item(mARParechnungsnr)
        Catch
            Get_AR_POS = Nothing
        End Try
    End Function

    ''' <summary>
    ''' The setter discards its value, so the count only changes through a load.
    ''' </summary>
    Public Property Count_AR_POS() As Long
        Get
            Count_AR_POS = lstAR_POS.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property


End Class
''' <summary>
''' One text line of an invoice; the instance methods persist the AR_TXT passed to them, not Me, so
''' any instance can serve as the gateway.
''' </summary>
Public Class AR_TXT

    Private mARTarechnungsnr As Long
    Private mARTarechnungspos As Long
    Private mARTsort As Long
    Private mARTtext As String
    Private mARTbetrag As Decimal
    Private mARTmwst As String
    ''' <summary>
    ''' Deletes the row matching the argument's invoice number and position; the key values are
    ''' concatenated unquoted as numbers.
    ''' </summary>
    Public Function Delete_AR_TXT(ByVal mAR_TXT As AR_TXT) As Boolean
        Dim myCmd As OleDbCommand
        Dim gSQl As String
        Dim nRet As Long

        On Error GoTo Err_Delete
        gSQl = "DELETE FROM AR_TXT WHERE ARTarechnungsnr = " & mAR_TXT.ARTarechnungsnr & " AND ARTarechnungspos = " & mAR_TXT.ARTarechnungspos
        myCmd = New OleDbCommand(gSQl, gCnn)
        nRet = OleCommand(myCmd, "AR_TXT")
        ' Comparing the Long result with False is true only when OleCommand returned 0.
        If nRet = False Then
            Delete_AR_TXT = False
            Exit Function
        End If

        Delete_AR_TXT = True
        Exit Function
Err_Delete:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Delete_AR_TXT")
        Delete_AR_TXT = False
        Exit Function

    End Function

    ''' <summary>
    ''' The WHERE clause uses the same number and position that SET writes back, so this method can
    ''' change sort, text, amount and tax code but never move a row to another key.
    ''' </summary>
    Public Function Update_AR_TXT(ByVal mAR_TXT As AR_TXT) As Boolean
        Dim mDELTA_AR_TXT As AR_TXT
        Dim myCmd As OleDbCommand
        Dim gSQl As String
        Dim nRet As Long

        mDELTA_AR_TXT = New AR_TXT
        On Error GoTo Err_Update
        ' The object is passed by reference, so the caller's ARTtext is changed as well.
        Replace_Az(mAR_TXT)

        ' The ? markers are bound by position in OleDb, so the first parameter added fills ARTtext
        ' and the second ARTmwst; reordering either breaks the mapping.
        gSQl = "UPDATE AR_TXT set ARTarechnungsnr = " & gAZ & mAR_TXT.ARTarechnungsnr & gAZ & ", ARTarechnungspos = " & gAZ & mAR_TXT.ARTarechnungspos & gAZ & ", ARTsort = " & gAZ & mAR_TXT.ARTsort & gAZ & ", ARTtext = ?, ARTbetrag = " & gAZ & StrFld(mAR_TXT.ARTbetrag) & gAZ & ", ARTmwst = ?  WHERE ARTarechnungsnr = " & mAR_TXT.ARTarechnungsnr & " AND ARTarechnungspos = " & mAR_TXT.ARTarechnungspos


        myCmd = New OleDbCommand(gSQl, gCnn)
        ' Nothing becomes an empty string so each parameter always carries a value.
        myCmd.Parameters.AddWithValue("@ARTtext", If(mAR_TXT.ARTtext, ""))
        myCmd.Parameters.AddWithValue("@ARTmwst", If(mAR_TXT.ARTmwst, ""))
        nRet = OleCommand(myCmd, "AR_TXT")
        If nRet = False Then
            Update_AR_TXT = False
            Exit Function
        End If

        Update_AR_TXT = True
        Exit Function
Err_Update:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update AR_TXT")
        Update_AR_TXT = False
        Exit Function
    End Function


    Public Function Insert_AR_TXT(ByVal mAR_TXT As AR_TXT) As Boolean
        Dim myCmd As OleDbCommand
        Dim gSQl As String
        Dim nRet As Long

        On Error GoTo Err_Insert
        Replace_Az(mAR_TXT)
        ' Here ARTtext precedes ARTmwst in the column list, matching the order the two parameters
        ' are added below.
        gSQl = "INSERT INTO AR_TXT (ARTarechnungsnr, ARTarechnungspos, ARTsort, ARTtext, ARTmwst, ARTbetrag) " & "VALUES (" & gAZ & mAR_TXT.ARTarechnungsnr & gAZ & ", " & gAZ & mAR_TXT.ARTarechnungspos & gAZ & ", " & gAZ & mAR_TXT.ARTsort & gAZ & ", ?, ?, " & gAZ & StrFld(mAR_TXT.ARTbetrag) & gAZ & ")"

        myCmd = New OleDbCommand(gSQl, gCnn)
        myCmd.Parameters.AddWithValue("@ARTtext", If(mAR_TXT.ARTtext, ""))
        myCmd.Parameters.AddWithValue("@ARTmwst", If(mAR_TXT.ARTmwst, ""))
        nRet = OleCommand(myCmd, "AR_TXT")
        If nRet = False Then
            Insert_AR_TXT = False
            Exit Function
        End If

        Insert_AR_TXT = True
        Exit Function
Err_Insert:
        ' A duplicate key is recognised from the error text and gets its own message; either way
        ' the result is False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, "Fehler in Insert AR_TXT")
            Insert_AR_TXT = False
            Exit Function
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, vbCritical, "Fehler in Insert AR_TXT")
        Insert_AR_TXT = False
        Exit Function
    End Function


    ''' <summary>
    ''' Returns the single row for number and position, a new AR_TXT filled from it, or Nothing when
    ''' no row matches or an error occurs; only the first row is used if several match.
    ''' </summary>
    Public Function Read_AR_TXT(ByVal nARTarechnungsnr As Long, ByVal nARTarechnungspos As Long) As AR_TXT
        Dim gSQl As String
        Dim myCmd As OleDbCommand
        Dim myReader As OleDbDataReader
        Dim mAR_TXT As New AR_TXT
        On Error GoTo Err_Read

        gSQl = "SELECT * FROM AR_TXT WHERE ARTarechnungsnr = " & nARTarechnungsnr & " AND ARTarechnungspos = " & nARTarechnungspos
        myCmd = New OleDbCommand(gSQl, gCnn)
        myReader = myCmd.ExecuteReader()
        myReader.Read()
        ' HasRows reports whether the query returned any row, independent of the Read call above.
        If myReader.HasRows Then


            mAR_TXT.ARTarechnungsnr = CheckDBNull(myReader("ARTarechnungsnr"), enumObjectType.TYPElng)
            mAR_TXT.ARTarechnungspos = CheckDBNull(myReader("ARTarechnungspos"), enumObjectType.TYPElng)
            mAR_TXT.ARTsort = CheckDBNull(myReader("ARTsort"), enumObjectType.TYPElng)
            mAR_TXT.ARTtext = CheckDBNull(myReader("ARTtext"), enumObjectType.TYPEstr)
            mAR_TXT.ARTmwst = CheckDBNull(myReader("ARTmwst"), enumObjectType.TYPEstr)
            mAR_TXT.ARTbetrag = CheckDBNull(myReader("ARTbetrag"), enumObjectType.TYPEcur)

        Else
            mAR_TXT = Nothing
        End If
        myReader.Close()
        ' Returning here keeps the error block below from running on success.
        Return mAR_TXT
Err_Read:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Read_AR_TXT")
        If Not myReader Is Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        Read_AR_TXT = Nothing
        Exit Function
    End Function

    ''' <summary>
    ''' The parameter is untyped, so its members are resolved at run time; every double quote
    ''' becomes a single quote, e.g. 5"x gives 5'x.
    ''' </summary>
    Private Function Replace_Az(ByVal mAR_TXT) As AR_TXT
        mAR_TXT.ARTtext = Replace(mAR_TXT.ARTtext, Chr(34), "'")

        Replace_Az = mAR_TXT
    End Function

    Public Property ARTarechnungsnr() As Long
        Get
            ARTarechnungsnr = mARTarechnungsnr
        End Get
        Set(ByVal Value As Long)
            mARTarechnungsnr = Value
        End Set
    End Property
    Public Property ARTarechnungspos() As Long
        Get
            ARTarechnungspos = mARTarechnungspos
        End Get
        Set(ByVal Value As Long)
            mARTarechnungspos = Value
        End Set
    End Property
    Public Property ARTsort() As Long
        Get
            ARTsort = mARTsort
        End Get
        Set(ByVal Value As Long)
            mARTsort = Value
        End Set
    End Property
    Public Property ARTtext() As String
        Get
            ARTtext = mARTtext
        End Get
        Set(ByVal Value As String)
            mARTtext = Value
        End Set
    End Property
    Public Property ARTmwst() As String
        Get
            ARTmwst = mARTmwst
        End Get
        Set(ByVal Value As String)
            mARTmwst = Value
        End Set
    End Property
    Public Property ARTbetrag() As Decimal
        Get
            ARTbetrag = mARTbetrag
        End Get
        Set(ByVal Value As Decimal)
            mARTbetrag = Value
        End Set
    End Property
End Class
''' <summary>
''' Both loaders fill the same list, so whichever load ran last decides what Get_AR_TXT and
''' Count_AR_TXT see.
''' </summary>
Public Class AR_TXTListe
    Private lstAR_TXT As New SortedList

    Public Sub Load_AR_TXT_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        On Error GoTo errLbl
        Dim mAR_TXT As AR_TXT
        Dim mCmd As OleDbCommand
        Dim mRecSet As OleDbDataReader
        Dim gSQL As String
        Dim l As Long

        lstAR_TXT.Clear()

        ' Same SQL assembly as the AR_POS list: gSQLlimit after SELECT, gSQLwhere verbatim after
        ' the table.
        gSQL = "SELECT " & gSQLlimit & " * FROM AR_TXT " & gSQLwhere
        mCmd = New OleDbCommand(gSQL, gCnn)
        mRecSet = mCmd.ExecuteReader

        Do While mRecSet.Read
            l = l + 1
            mAR_TXT = New AR_TXT
            mAR_TXT.ARTarechnungsnr = CheckDBNull(mRecSet("ARTarechnungsnr"), enumObjectType.TYPElng)
            mAR_TXT.ARTarechnungspos = CheckDBNull(mRecSet("ARTarechnungspos"), enumObjectType.TYPElng)
            mAR_TXT.ARTsort = CheckDBNull(mRecSet("ARTsort"), enumObjectType.TYPElng)
            mAR_TXT.ARTtext = CheckDBNull(mRecSet("ARTtext"), enumObjectType.TYPEstr)
            mAR_TXT.ARTmwst = CheckDBNull(mRecSet("ARTmwst"), enumObjectType.TYPEstr)
            mAR_TXT.ARTbetrag = CheckDBNull(mRecSet("ARTbetrag"), enumObjectType.TYPEcur)

            lstAR_TXT.Add(l, mAR_TXT)
        Loop
        mRecSet.Close()
        Exit Sub
errLbl:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Load_AR_TXT")
        If Not mRecSet Is Nothing AndAlso Not mRecSet.IsClosed Then mRecSet.Close()
    End Sub
    ''' <summary>
    ''' Builds one entry per distinct tax code holding the summed amount, e.g. rows (20, 100), (20,
    ''' 50), (10, 30) give entry 1 = "10"/30 and entry 2 = "20"/150; all other properties keep their
    ''' defaults.
    ''' </summary>
    Public Sub Load_AR_TXT_Liste_MWST(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        On Error GoTo errLbl
        Dim mAR_TXT As AR_TXT
        Dim mCmd As OleDbCommand
        Dim mRecSet As OleDbDataReader
        Dim gSQL As String
        Dim l As Long

        lstAR_TXT.Clear()


        ' gSQLwhere sits before GROUP BY, so it may hold only a WHERE clause; the ordering
        ' compares ARTmwst as text.
        gSQL = "SELECT ARTmwst, sum(ARTbetrag) as ARTmwstsumme FROM AR_TXT " & gSQLwhere & " GROUP BY ARTmwst ORDER BY ARTmwst"

        mCmd = New OleDbCommand(gSQL, gCnn)
        mRecSet = mCmd.ExecuteReader

        Do While mRecSet.Read
            l = l + 1
            mAR_TXT = New AR_TXT
            mAR_TXT.ARTmwst = CheckDBNull(mRecSet("ARTmwst"), enumObjectType.TYPEstr)
            ' The sum arrives under the alias ARTmwstsumme and is stored in ARTbetrag.
            mAR_TXT.ARTbetrag = CheckDBNull(mRecSet("ARTmwstsumme"), enumObjectType.TYPEcur)

            lstAR_TXT.Add(l, mAR_TXT)
        Loop
        mRecSet.Close()
        Exit Sub
errLbl:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Load_AR_TXT_Liste_MWST")
        If Not mRecSet Is Nothing AndAlso Not mRecSet.IsClosed Then mRecSet.Close()
    End Sub
    ''' <summary>
    ''' Looks up by running key from the last load; a missing key yields Nothing.
    ''' </summary>
    Public Function Get_AR_TXT(ByVal mARTarechnungsnr As Long) As AR_TXT
        Try
            Get_AR_TXT = lstAR_TXT.Item(mARTarechnungsnr)
        Catch
            Get_AR_TXT = Nothing
        End Try
    End Function
    ''' <summary>
    ''' The setter ignores its value; the count reflects only the last load.
    ''' </summary>
    Public Property Count_AR_TXT() As Long
        Get
            Count_AR_TXT = lstAR_TXT.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
