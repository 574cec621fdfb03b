Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class MVERTRAG_VSTListe
    ''' <summary>
    ''' Keys are Long row counters (1, 2, 3 …) assigned in read order, not values from the database.
    ''' </summary>
    Dim lstMVERTRAG_VST As New SortedList

    ''' <summary>
    ''' gSQLlimit is placed between SELECT and the column list. gSQLwhere is appended after the last
    ''' join, so it can carry WHERE and ORDER BY text. The list is cleared before error handling
    ''' starts, so a failed query leaves it empty or partly filled.
    ''' </summary>
    Public Sub Load_MVERTRAG_VST_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        lstMVERTRAG_VST.Clear()

        On Error GoTo L0

        Dim MVERTRAG_VST As MVERTRAG_VST
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim myReader As System.Data.OleDb.OleDbDataReader
        Dim i As Long
        Dim SQL As String

        ' Every join is a LEFT JOIN, so a row with no matching unit, project or unit-type entry is
        ' still returned, with those extra columns left null.
        SQL = "SELECT " & gSQLlimit & " MVERTRAG_VST.*, TOPS.TOPeinheitenart, TOPS.TOPparifizierung, TOPS.TOPgeschoss, TOPS.TOPvkadnr, " & _
                "TOPS.TOPvkadnr2, PROJEKT.PJname, PROJEKT.PJkurzzeichen, " & _
                "[Abfrage CODE_POS EINHEITENART].CTPtxt3, [Abfrage CODE_POS EINHEITENART].CTPtxt4, [Abfrage CODE_POS EINHEITENART].CTPtxt5 " & _
                "FROM (((MVERTRAG_VST LEFT JOIN TOPS on MVERTRAG_VST.MVSeinheitennr = TOPS.TOPeinheitennr AND MVERTRAG_VST.MVSprojektnr = TOPS.TOPprojektnr) " & _
                "LEFT JOIN PROJEKT on MVERTRAG_VST.MVSprojektnr = PROJEKT.PJprojektnr) " & _
                "LEFT JOIN [Abfrage CODE_POS EINHEITENART] on TOPS.TOPeinheitenart =  [Abfrage CODE_POS EINHEITENART].CTPindex) " & gSQLwhere

        cmd = New System.Data.OleDb.OleDbCommand(SQL, gCnn)
        myReader = cmd.ExecuteReader()

        Do While myReader.Read()
            i = i + 1
            MVERTRAG_VST = New MVERTRAG_VST

            MVERTRAG_VST.MVSvertragsnr = CheckDBNull(myReader("MVSvertragsnr"), enumObjectType.TYPElng)
            MVERTRAG_VST.MVSeinheitennr = CheckDBNull(myReader("MVSeinheitennr"), enumObjectType.TYPEstr)
            MVERTRAG_VST.MVSmonat = CheckDBNull(myReader("MVSmonat"), enumObjectType.TYPEdat)
            MVERTRAG_VST.MVSprojektnr = CheckDBNull(myReader("MVSprojektnr"), enumObjectType.TYPElng)

            MVERTRAG_VST.MVSnetto = CheckDBNull(myReader("MVSnetto"), enumObjectType.TYPEcur)
            MVERTRAG_VST.MVSmwstproz = CheckDBNull(myReader("MVSmwstproz"), enumObjectType.TYPEcur)
            MVERTRAG_VST.MVSmwst = CheckDBNull(myReader("MVSmwst"), enumObjectType.TYPEcur)
            MVERTRAG_VST.MVSbrutto = CheckDBNull(myReader("MVSbrutto"), enumObjectType.TYPEcur)

            MVERTRAG_VST.MVSnetto2 = CheckDBNull(myReader("MVSnetto2"), enumObjectType.TYPEcur)
            MVERTRAG_VST.MVSmwstproz2 = CheckDBNull(myReader("MVSmwstproz2"), enumObjectType.TYPEcur)
            MVERTRAG_VST.MVSmwst2 = CheckDBNull(myReader("MVSmwst2"), enumObjectType.TYPEcur)
            MVERTRAG_VST.MVSbrutto2 = CheckDBNull(myReader("MVSbrutto2"), enumObjectType.TYPEcur)

            MVERTRAG_VST.MVSbruttoG = CheckDBNull(myReader("MVSbruttoG"), enumObjectType.TYPEcur)

            MVERTRAG_VST._PJname = CheckDBNull(myReader("PJname"), enumObjectType.TYPEstr)
            MVERTRAG_VST._PJkurzzeichen = CheckDBNull(myReader("PJkurzzeichen"), enumObjectType.TYPEstr)
            MVERTRAG_VST._TOPeinheitenart = CheckDBNull(myReader("TOPeinheitenart"), enumObjectType.TYPEstr)
            MVERTRAG_VST._TOPparifizierung = CheckDBNull(myReader("TOPparifizierung"), enumObjectType.TYPEstr)
            MVERTRAG_VST._TOPgeschoss = CheckDBNull(myReader("TOPgeschoss"), enumObjectType.TYPEstr)

            MVERTRAG_VST._TOPvkadnr = CheckDBNull(myReader("TOPvkadnr"), enumObjectType.TYPElng)
            MVERTRAG_VST._TOPvkadnr2 = CheckDBNull(myReader("TOPvkadnr2"), enumObjectType.TYPElng)

            MVERTRAG_VST._TOPeinheitenart3 = CheckDBNull(myReader("CTPtxt3"), enumObjectType.TYPEstr)
            MVERTRAG_VST._TOPeinheitenart4 = CheckDBNull(myReader("CTPtxt4"), enumObjectType.TYPEstr)
            MVERTRAG_VST._TOPeinheitenart5 = CheckDBNull(myReader("CTPtxt5"), enumObjectType.TYPEstr)

            ' When the lookup supplies no CTPtxt4 text, the raw unit-type code from TOPS is used,
            ' so this field always holds some unit-type label.
            If MVERTRAG_VST._TOPeinheitenart4 = "" Then
                MVERTRAG_VST._TOPeinheitenart4 = MVERTRAG_VST._TOPeinheitenart
            End If

            lstMVERTRAG_VST.Add(i, MVERTRAG_VST)

        Loop

        myReader.Close()

        Exit Sub

' On any runtime error the reader is closed and the error is shown. Rows added before the failure
' stay in the list.
L0:
		If Not myReader Is Nothing Then myReader.Close()
		MsgBox( Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Load_MVERTRAG_VST")
    End Sub
    ''' <summary>
    ''' Adds up a contract's VST amounts for one calendar year. The amounts come from the contract's
    ''' units in MVERTRAG_TOP and are limited to VST rows whose contract has the same MVKadnr3 and
    ''' MVKadnr4. Only the unit number, VAT rate and the three sums are set on each entry.
    ''' </summary>
    Public Sub Load_MVERTRAG_VST_Liste_Jahr(ByVal nMVK As MVERTRAG, ByVal nJahr As Long)
        lstMVERTRAG_VST.Clear()

        On Error GoTo L0

        Dim MVERTRAG_VST As MVERTRAG_VST
        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim myReader As System.Data.OleDb.OleDbDataReader
        Dim i As Long
        Dim SQL As String


        ' The WHERE tests on B and C drop rows that found no match, so the LEFT JOINs behave like
        ' inner joins. Example: unit 5 has two rows at 20% with netto 100 and 150, so it yields
        ' one entry with netto 250.
        SQL = "SELECT C.MVKadnr3, C.MVKadnr4, " & _
            "B.MVSprojektnr, B.MVSeinheitennr, B.MVSmwstproz, " & _
            "SUM(B.MVSnetto) as Netto, SUM(B.MVSmwst) as Mwst, SUM(B.MVSbrutto) as Brutto " & _
            "from MVERTRAG_TOP as A " & _
            "LEFT JOIN MVERTRAG_VST as B on A.MVTprojektnr = B.MVSprojektnr and A.MVTeinheitennr = B.MVSeinheitennr " & _
            "LEFT JOIN MVERTRAG as C on B.MVSvertragsnr = C.MVKvertragsnr " & _
            "WHERE A.MVTvertragsnr = " & nMVK.MVKvertragsnr & " AND YEAR(B.MVSmonat) = " & nJahr & " AND C.MVKadnr3 = " & nMVK.MVKadnr3 & " AND C.MVKadnr4 = " & nMVK.MVKadnr4 & _
            " GROUP BY C.MVKadnr3, C.MVKadnr4, B.MVSprojektnr, B.MVSeinheitennr, B.MVSmwstproz " & _
            "ORDER BY B.MVSeinheitennr, B.MVSmwstproz "

        cmd = New System.Data.OleDb.OleDbCommand(SQL, gCnn)
        myReader = cmd.ExecuteReader()

        Do While myReader.Read()
            i = i + 1
            MVERTRAG_VST = New MVERTRAG_VST

            MVERTRAG_VST.MVSeinheitennr = CheckDBNull(myReader("MVSeinheitennr"), enumObjectType.TYPEstr)

            MVERTRAG_VST.MVSnetto = CheckDBNull(myReader("Netto"), enumObjectType.TYPEcur)
            MVERTRAG_VST.MVSmwstproz = CheckDBNull(myReader("MVSmwstproz"), enumObjectType.TYPEcur)
            MVERTRAG_VST.MVSmwst = CheckDBNull(myReader("Mwst"), enumObjectType.TYPEcur)
            MVERTRAG_VST.MVSbrutto = CheckDBNull(myReader("Brutto"), enumObjectType.TYPEcur)

            ' The counter key keeps the ORDER BY sequence, which is by unit and then by VAT rate.
            lstMVERTRAG_VST.Add(i, MVERTRAG_VST)

        Loop
        myReader.Close()

        Exit Sub

L0:
		If Not myReader Is Nothing Then myReader.Close()
		MsgBox( Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Load_MVERTRAG_VST")
    End Sub
    ''' <summary>
    ''' Looks up the entry stored under the given key, which is matched against the row counter. If
    ''' the lookup throws, the function returns Nothing.
    ''' </summary>
    Public Function Get_MVERTRAG_VST(ByVal mMVSvertragsnr As Long) As MVERTRAG_VST
        Try
            Get_MVERTRAG_VST = lstMVERTRAG_VST.Item(mMVSvertragsnr)
        Catch
            Get_MVERTRAG_VST = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reports how many entries the last load stored. Assigning a value changes nothing.
    ''' </summary>
    Public Property Count_MVERTRAG_VST() As Long
        Get
            Count_MVERTRAG_VST = lstMVERTRAG_VST.Count()
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

End Class
