Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class MVERTRAG_VSListe
    ''' <summary>
    ''' Holds the rows of the most recent load, keyed by a running Long that starts at 1 for the
    ''' first row read; each load method clears it first, so it never mixes results of two loads.
    ''' </summary>
    Private lstMVERTRAG_VS As SortedList

    Public Sub New()
        lstMVERTRAG_VS = New SortedList
    End Sub

    ''' <summary>
    ''' Builds one row per MVERTRAG_VS record with its contract, project and up to four address
    ''' records, then fills lstMVERTRAG_VS in reader order. gSQLlimit goes between SELECT and the
    ''' column list (e.g. "TOP 50" or empty), and gSQLwhere is appended after the FROM clause, so it
    ''' must start with a clause keyword such as WHERE or ORDER BY.
    ''' </summary>
    Public Sub Load_MVERTRAG_VS_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        'lädt eine Liste von MVERTRAG_VS Objekten (in abhängige Klasse)      
        Dim Liste_ID As Long
        Dim auItem As MVERTRAG_VS
        Dim lcmdsql As OleDb.OleDbCommand
        Dim lmdr As OleDb.OleDbDataReader

        Dim strSQL As String

        ' Clearing happens before the error handler is armed, so even a failed load never leaves
        ' rows from an earlier call.
        lstMVERTRAG_VS.Clear()
        ' From here any runtime error jumps to Fehler, which shows a message and returns without
        ' rethrowing; rows added before the failure stay in the list.
        On Error GoTo Fehler

        ' The INNER JOIN drops MVERTRAG_VS rows whose contract number has no MVERTRAG match, while
        ' the LEFT JOINs keep rows with a missing project or address and give those columns NULL.
        ' ADRESSE is joined four times, so each copy's ADsube/ADemail is aliased (AD1sube,
        ' AD2email, ...) to keep the reader's column names distinct. The MVZdatum subquery takes
        ' one payment date for the same contract and month; without ORDER BY, which date wins
        ' among several is not fixed.
        strSQL = "SELECT " & gSQLlimit & " MVERTRAG_VS.*, " & _
                            " (SELECT TOP 1 MVZdatum from MVERTRAG_ZA WHERE MVZvertragsnr = MVERTRAG_VS.MVVvertragsnr and MVZmonat = MVERTRAG_VS.MVVmonat) as MVZdatum, " & _
                            " MVERTRAG.MVKprojektnr, MVERTRAG.MVKvertragsnr, MVERTRAG.MVKadnr, MVERTRAG.MVKadnr2, MVERTRAG.MVKadnr3, MVERTRAG.MVKtops, MVERTRAG.MVKmietfaelligkeit, MVERTRAG.MVKzahlref, MVERTRAG.MVKstrom, " & _
                            " ADRESSE.ADsube as AD1sube, ADRESSE.ADemail as AD1email, ADRESSE.ADkontoDeb as AD1kontoDeb, " & _
                            " ADRESSE2.ADsube as AD2sube, ADRESSE2.ADemail as AD2email, ADRESSE3.ADsube as AD3sube, ADRESSE3.ADemail as AD3email, ADRESSE4.ADsube as AD4sube, ADRESSE4.ADemail as AD4email," & _
                            " PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJland, PROJEKT.PJbereich " & _
                            " FROM ((((((MVERTRAG_VS INNER JOIN MVERTRAG ON MVERTRAG_VS.MVVvertragsnr = MVERTRAG.MVKvertragsnr)" & _
                            " LEFT JOIN ADRESSE ON MVERTRAG.MVKadnr = ADRESSE.ADadnr)" & _
                            " LEFT JOIN PROJEKT on MVERTRAG.MVKprojektnr = PROJEKT.PJprojektnr)" & _
                            " LEFT JOIN ADRESSE AS ADRESSE2 on MVERTRAG.MVKadnr2 = ADRESSE2.ADadnr)" & _
                            " LEFT JOIN ADRESSE AS ADRESSE3 on MVERTRAG.MVKadnr3 = ADRESSE3.ADadnr)" & _
                            " LEFT JOIN ADRESSE AS ADRESSE4 on MVERTRAG.MVKadnr4 = ADRESSE4.ADadnr) "

        ' The filter is appended as-is with no separator added; the FROM text already ends in a
        ' space.
        strSQL = strSQL & gSQLwhere

        lcmdsql = New OleDb.OleDbCommand(strSQL, gCnn)
        lmdr = lcmdsql.ExecuteReader

        While (lmdr.Read())
            ' Liste_ID is a local Long starting at 0, so keys run 1, 2, 3, ... per call and are
            ' unique, keeping SortedList.Add from failing on a duplicate key.
            Liste_ID = Liste_ID + 1

            auItem = New MVERTRAG_VS

            auItem.MVVvertragsnr = CheckDBNull(lmdr.Item("MVVvertragsnr"), enumObjectType.VTLng)
            auItem.MVVmonat = CheckDBNull(lmdr.Item("MVVmonat"), enumObjectType.VTDate)
            auItem.MVVnetto1 = CheckDBNull(lmdr.Item("MVVnetto1"), enumObjectType.VTCur)
            auItem.MVVbrutto1 = CheckDBNull(lmdr.Item("MVVbrutto1"), enumObjectType.VTCur)
            auItem.MVVnetto2 = CheckDBNull(lmdr.Item("MVVnetto2"), enumObjectType.VTCur)
            auItem.MVVbrutto2 = CheckDBNull(lmdr.Item("MVVbrutto2"), enumObjectType.VTCur)
            auItem.MVVbruttoG = CheckDBNull(lmdr.Item("MVVbruttoG"), enumObjectType.VTCur)
            auItem.MVVbezahlt = CheckDBNull(lmdr.Item("MVVbezahlt"), enumObjectType.VTCur)
            auItem.MVVhonorar = CheckDBNull(lmdr.Item("MVVhonorar"), enumObjectType.VTCur)
            auItem.MVVhonorarMwst = CheckDBNull(lmdr.Item("MVVhonorarMwst"), enumObjectType.VTCur)
            auItem.MVVbelegaus = CheckDBNull(lmdr.Item("MVVbelegaus"), enumObjectType.VTStr)
            auItem.MVVbemerkung = CheckDBNull(lmdr.Item("MVVbemerkung"), enumObjectType.VTStr)
            auItem.MVVausbuchkz = CheckDBNull(lmdr.Item("MVVausbuchkz"), enumObjectType.VTLng)
            auItem.MVVmahnkz = CheckDBNull(lmdr.Item("MVVmahnkz"), enumObjectType.VTLng)
            auItem.MVVaeda = CheckDBNull(lmdr.Item("MVVaeda"), enumObjectType.VTDate)
            auItem.MVVaeuser = CheckDBNull(lmdr.Item("MVVaeuser"), enumObjectType.VTStr)
            auItem.MVVerda = CheckDBNull(lmdr.Item("MVVerda"), enumObjectType.VTDate)
            auItem.MVVeruser = CheckDBNull(lmdr.Item("MVVeruser"), enumObjectType.VTStr)

            ' Only the fields the query aliases for addresses are read here; the underscore fields
            ' carry joined, read-only context rather than MVERTRAG_VS columns.
            auItem._ADsube = CheckDBNull(lmdr.Item("AD1sube"), enumObjectType.VTStr)
            auItem._ADsube2 = CheckDBNull(lmdr.Item("AD2sube"), enumObjectType.VTStr)
            auItem._ADsube3 = CheckDBNull(lmdr.Item("AD3sube"), enumObjectType.VTStr)
            auItem._ADsube4 = CheckDBNull(lmdr.Item("AD4sube"), enumObjectType.VTStr)
            auItem._AD1email = CheckDBNull(lmdr.Item("AD1email"), enumObjectType.VTStr)
            auItem._AD2email = CheckDBNull(lmdr.Item("AD2email"), enumObjectType.VTStr)
            auItem._AD3email = CheckDBNull(lmdr.Item("AD3email"), enumObjectType.VTStr)
            auItem._AD4email = CheckDBNull(lmdr.Item("AD4email"), enumObjectType.VTStr)
            auItem._AD1kontoDeb = CheckDBNull(lmdr.Item("AD1kontoDeb"), enumObjectType.VTStr)

            auItem._MVKprojektnr = CheckDBNull(lmdr.Item("MVKprojektnr"), enumObjectType.VTLng)
            auItem._MVKtops = CheckDBNull(lmdr.Item("MVKtops"), enumObjectType.VTStr)
            ' Comes from the correlated subquery, so it is NULL in the reader when no MVERTRAG_ZA
            ' row matches that contract and month.
            auItem._MVZdatum = CheckDBNull(lmdr.Item("MVZdatum"), enumObjectType.VTDate)
            auItem._MVKmietfaelligkeit = CheckDBNull(lmdr.Item("MVKmietfaelligkeit"), enumObjectType.VTLng)
            auItem._MVKstrom = CheckDBNull(lmdr.Item("MVKstrom"), enumObjectType.VTCur)
            auItem._PJname = CheckDBNull(lmdr.Item("PJname"), enumObjectType.VTStr)
            auItem._PJkurzzeichen = CheckDBNull(lmdr.Item("PJkurzzeichen"), enumObjectType.VTStr)
            auItem._PJland = CheckDBNull(lmdr.Item("PJland"), enumObjectType.VTStr)

            auItem._PJbereich = CheckDBNull(lmdr.Item("PJbereich"), enumObjectType.VTStr)

            ' The key is the row's position in the result, not MVVvertragsnr, so the list order
            ' follows the query's ORDER BY if gSQLwhere supplies one.
            lstMVERTRAG_VS.Add(Liste_ID, auItem)
        End While
        lmdr.Close()

        Exit Sub
Fehler:
        ' lmdr is still Nothing if the error happened before ExecuteReader returned, hence the
        ' check before closing.
        If Not lmdr Is Nothing AndAlso Not lmdr.IsClosed Then lmdr.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_MVERTRAG_VS")
    End Sub

    ''' <summary>
    ''' Computes the yearly fee total of one contract and stores it as a single item: Netto in
    ''' MVVnetto1 and Brutto in MVVbrutto1, reusing those fields rather than the honorar ones.
    ''' </summary>
    Public Sub Load_MVERTRAG_VS_Liste_Jahr(ByVal nVertragsnr As Long, ByVal nJahr As Long)
        'lädt eine Liste von MVERTRAG_VS Objekten (in abhängige Klasse)      
        Dim Liste_ID As Long
        Dim auItem As MVERTRAG_VS
        Dim lcmdsql As OleDb.OleDbCommand
        Dim lmdr As OleDb.OleDbDataReader

        Dim strSQL As String

        lstMVERTRAG_VS.Clear()
        On Error GoTo Fehler

        ' An aggregate without GROUP BY returns exactly one row, so the loop adds one item with
        ' key 1 even when no month matches (the sums are then NULL). Example: two months with
        ' MVVhonorar 100 and 50 and MVVhonorarMwst 20 and 10 give Netto 150 and Brutto 150 + 30 =
        ' 180. If either SUM is NULL the Brutto addition is NULL as well.
        strSQL = "SELECT SUM(MVVhonorar) as Netto, SUM(MVVhonorar) + SUM(MVVhonorarMwst) as Brutto " & _
                 " FROM MVERTRAG_VS where MVVvertragsnr = " & nVertragsnr & " AND YEAR(MVVmonat) = " & nJahr

        lcmdsql = New OleDb.OleDbCommand(strSQL, gCnn)
        lmdr = lcmdsql.ExecuteReader

        While (lmdr.Read())
            Liste_ID = Liste_ID + 1

            auItem = New MVERTRAG_VS

            auItem.MVVnetto1 = CheckDBNull(lmdr.Item("Netto"), enumObjectType.VTCur)
            auItem.MVVbrutto1 = CheckDBNull(lmdr.Item("Brutto"), enumObjectType.VTCur)
            lstMVERTRAG_VS.Add(Liste_ID, auItem)
        End While
        lmdr.Close()

        Exit Sub
Fehler:
        If Not lmdr Is Nothing AndAlso Not lmdr.IsClosed Then lmdr.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_MVERTRAG_VS")
    End Sub

    ''' <summary>
    ''' Loads open amounts per contract for dunning: each item gets the contract number in
    ''' MVVvertragsnr and the summed MVVbruttoG - MVVbezahlt in MVVbruttoG, overwriting that field's
    ''' normal meaning.
    ''' </summary>
    Public Sub Load_MVERTRAG_VS_Liste_Mahnung(ByVal gSQLwhere As String)
        'lädt eine Liste von MVERTRAG_VS Objekten (in abhängige Klasse)      
        Dim Liste_ID As Long
        Dim auItem As MVERTRAG_VS
        Dim lcmdsql As OleDb.OleDbCommand
        Dim lmdr As OleDb.OleDbDataReader

        Dim strSQL As String

        lstMVERTRAG_VS.Clear()
        On Error GoTo Fehler

        ' MVKprojektnr, MVKtops and MVKvertragsnr appear next to SUM, so gSQLwhere must contain a
        ' GROUP BY covering them (plus any WHERE/HAVING), or the query fails and only the error
        ' message appears. The LEFT JOIN keeps installments without a contract, but their
        ' MVKvertragsnr is then NULL.
        strSQL = "SELECT MVKprojektnr, MVKtops, MVKvertragsnr, sum(MVVbruttoG-MVVbezahlt) as offen " & _
        "from MVERTRAG_VS left join MVERTRAG on MVVvertragsnr = MVKvertragsnr "

        ' The query text ends in a space, so gSQLwhere can start directly with WHERE or GROUP BY.
        strSQL = strSQL & gSQLwhere

        lcmdsql = New OleDb.OleDbCommand(strSQL, gCnn)
        lmdr = lcmdsql.ExecuteReader

        While (lmdr.Read())
            Liste_ID = Liste_ID + 1

            auItem = New MVERTRAG_VS


            auItem.MVVvertragsnr = CheckDBNull(lmdr.Item("MVKvertragsnr"), enumObjectType.VTLng)
            ' The column is read as "offen"; a negative value means more was paid than was billed
            ' in the grouped rows.
            auItem.MVVbruttoG = CheckDBNull(lmdr.Item("offen"), enumObjectType.VTCur)


            lstMVERTRAG_VS.Add(Liste_ID, auItem)
        End While
        lmdr.Close()

        Exit Sub
Fehler:
        If Not lmdr Is Nothing AndAlso Not lmdr.IsClosed Then lmdr.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_MVERTRAG_VS")
    End Sub

    ''' <summary>
    ''' Same row mapping as Load_MVERTRAG_VS_Liste but without the address joins, and it also reads
    ''' MVKzahlref; gSQLlimit and gSQLwhere are spliced in the same way.
    ''' </summary>
    Public Sub Load_MVERTRAG_VS_Liste_Kontoauszug(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        'lädt eine Liste von MVERTRAG_VS Objekten (in abhängige Klasse)      
        Dim Liste_ID As Long
        Dim auItem As MVERTRAG_VS
        Dim lcmdsql As OleDb.OleDbCommand
        Dim lmdr As OleDb.OleDbDataReader

        Dim strSQL As String

        lstMVERTRAG_VS.Clear()
        On Error GoTo Fehler

        ' Only MVERTRAG and PROJEKT are joined here, so the address fields of each item stay at
        ' their defaults; code that reads _ADsube or the email fields after this load gets no
        ' data.
        strSQL = "SELECT " & gSQLlimit & " MVERTRAG_VS.*, " & _
                            " (SELECT TOP 1 MVZdatum from MVERTRAG_ZA WHERE MVZvertragsnr = MVERTRAG_VS.MVVvertragsnr and MVZmonat = MVERTRAG_VS.MVVmonat) as MVZdatum, " & _
                            " MVERTRAG.MVKprojektnr, MVERTRAG.MVKvertragsnr, MVERTRAG.MVKadnr, MVERTRAG.MVKadnr2, MVERTRAG.MVKadnr3, MVERTRAG.MVKtops, MVERTRAG.MVKmietfaelligkeit, MVERTRAG.MVKzahlref, MVERTRAG.MVKstrom, " & _
                            " PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJland, PROJEKT.PJbereich " & _
                            " FROM ((MVERTRAG_VS INNER JOIN MVERTRAG ON MVERTRAG_VS.MVVvertragsnr = MVERTRAG.MVKvertragsnr)" & _
                            " LEFT JOIN PROJEKT on MVERTRAG.MVKprojektnr = PROJEKT.PJprojektnr) "

        strSQL = strSQL & gSQLwhere

        lcmdsql = New OleDb.OleDbCommand(strSQL, gCnn)
        lmdr = lcmdsql.ExecuteReader

        While (lmdr.Read())
            Liste_ID = Liste_ID + 1

            auItem = New MVERTRAG_VS

            auItem.MVVvertragsnr = CheckDBNull(lmdr.Item("MVVvertragsnr"), enumObjectType.VTLng)
            auItem.MVVmonat = CheckDBNull(lmdr.Item("MVVmonat"), enumObjectType.VTDate)
            auItem.MVVnetto1 = CheckDBNull(lmdr.Item("MVVnetto1"), enumObjectType.VTCur)
            auItem.MVVbrutto1 = CheckDBNull(lmdr.Item("MVVbrutto1"), enumObjectType.VTCur)
            auItem.MVVnetto2 = CheckDBNull(lmdr.Item("MVVnetto2"), enumObjectType.VTCur)
            auItem.MVVbrutto2 = CheckDBNull(lmdr.Item("MVVbrutto2"), enumObjectType.VTCur)
            auItem.MVVbruttoG = CheckDBNull(lmdr.Item("MVVbruttoG"), enumObjectType.VTCur)
            auItem.MVVbezahlt = CheckDBNull(lmdr.Item("MVVbezahlt"), enumObjectType.VTCur)
            auItem.MVVhonorar = CheckDBNull(lmdr.Item("MVVhonorar"), enumObjectType.VTCur)
            auItem.MVVhonorarMwst = CheckDBNull(lmdr.Item("MVVhonorarMwst"), enumObjectType.VTCur)
            auItem.MVVbelegaus = CheckDBNull(lmdr.Item("MVVbelegaus"), enumObjectType.VTStr)
            auItem.MVVbemerkung = CheckDBNull(lmdr.Item("MVVbemerkung"), enumObjectType.VTStr)
            auItem.MVVausbuchkz = CheckDBNull(lmdr.Item("MVVausbuchkz"), enumObjectType.VTLng)
            auItem.MVVmahnkz = CheckDBNull(lmdr.Item("MVVmahnkz"), enumObjectType.VTLng)
            auItem.MVVaeda = CheckDBNull(lmdr.Item("MVVaeda"), enumObjectType.VTDate)
            auItem.MVVaeuser = CheckDBNull(lmdr.Item("MVVaeuser"), enumObjectType.VTStr)
            auItem.MVVerda = CheckDBNull(lmdr.Item("MVVerda"), enumObjectType.VTDate)
            auItem.MVVeruser = CheckDBNull(lmdr.Item("MVVeruser"), enumObjectType.VTStr)

            auItem._MVKprojektnr = CheckDBNull(lmdr.Item("MVKprojektnr"), enumObjectType.VTLng)
            auItem._MVKtops = CheckDBNull(lmdr.Item("MVKtops"), enumObjectType.VTStr)
            auItem._MVZdatum = CheckDBNull(lmdr.Item("MVZdatum"), enumObjectType.VTDate)
            auItem._MVKmietfaelligkeit = CheckDBNull(lmdr.Item("MVKmietfaelligkeit"), enumObjectType.VTLng)
            ' This load is the one that fills _MVKzahlref; the other loads select MVKzahlref but
            ' do not copy it.
            auItem._MVKzahlref = CheckDBNull(lmdr.Item("MVKzahlref"), enumObjectType.VTStr)
            auItem._MVKstrom = CheckDBNull(lmdr.Item("MVKstrom"), enumObjectType.VTCur)
            auItem._PJname = CheckDBNull(lmdr.Item("PJname"), enumObjectType.VTStr)
            auItem._PJkurzzeichen = CheckDBNull(lmdr.Item("PJkurzzeichen"), enumObjectType.VTStr)
            auItem._PJland = CheckDBNull(lmdr.Item("PJland"), enumObjectType.VTStr)

            auItem._PJbereich = CheckDBNull(lmdr.Item("PJbereich"), enumObjectType.VTStr)

            lstMVERTRAG_VS.Add(Liste_ID, auItem)
        End While
        lmdr.Close()

        Exit Sub
Fehler:
        If Not lmdr Is Nothing AndAlso Not lmdr.IsClosed Then lmdr.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_MVERTRAG_VS_Liste_Kontoauszug")
    End Sub

    ''' <summary>
    ''' Looks up an item by its list key, which is the 1-based row position of the last load, not
    ''' the contract number of the row. A missing key yields Nothing, and the Catch also returns
    ''' Nothing for any lookup error.
    ''' </summary>
    Public Function Get_MVERTRAG_VS(ByVal mMVVvertragsnr As Long) As MVERTRAG_VS
        'Parameter: eindeutiger Key (Long)
        Try
            ' The Long argument matches the boxed Long keys added by the load methods; a key of
            ' another numeric type would not be found.
            Get_MVERTRAG_VS = lstMVERTRAG_VS.Item(mMVVvertragsnr)
        Catch ex As Exception
            Get_MVERTRAG_VS = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Reports how many rows the last load added; after a failed load this is the number read
    ''' before the error.
    ''' </summary>
    Public Property Count_MVERTRAG_VS() As Long
        Get
            Count_MVERTRAG_VS = lstMVERTRAG_VS.Count
        End Get
        Set(ByVal Value As Long)
        End Set
    End Property

    ''' <summary>
    ''' Empties the list without touching the database; the next load also clears it.
    ''' </summary>
    Public Function Clear()
        lstMVERTRAG_VS.Clear()
    End Function


End Class
