''' <summary>
''' Loads bank guarantees, together with their contract, project, trade and address data, into a
''' private sorted list and serves them from that list. Load_WVERTRAG_BG_Liste must run first. It
''' empties the list, runs one joined query built from SQL fragments the caller supplies, and stores
''' one WVERTRAG_BG object per row under a running counter. Get_WVERTRAG_BG and Count_WVERTRAG_BG
''' then read that list, so their results reflect only the most recent load.
''' </summary>
Public Class WVERTRAG_BGListe

    ' Bankgarantien zu einem Vertrag abfragen

    Dim lstWVERTRAG_BG As New SortedList

    Public Sub Load_WVERTRAG_BG_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim lKey As Long

        ' Clearing first means each call replaces the previous result; if the query fails later,
        ' the list stays empty or holds only the rows read before the error.
        lstWVERTRAG_BG.Clear()
        ' Any runtime error below jumps to Fehler, which shows a message box instead of passing
        ' the error on to the caller.
        On Error GoTo Fehler

        Dim myWVERTRAG_BG As WVERTRAG_BG
        Dim cmdO As OleDb.OleDbCommand
        Dim myReader As OleDb.OleDbDataReader

        ' gSQLlimit is placed directly after SELECT, for example as a row limit, and gSQLwhere is
        ' appended unchanged after the last join, so it must carry its own WHERE or ORDER BY
        ' keyword. The INNER joins drop guarantees whose contract or project has no match. The
        ' LEFT joins keep guarantees that have no trade or address, leaving those columns DBNull.
        ' ADRESSE is joined twice under aliases, so the contract's address and the bank's address
        ' come back as separate columns, AD1sube and AD2sube.
        Dim mySQL = "SELECT " & gSQLlimit & " WVERTRAG_BG.*, WVERTRAG.*, " & _
                         " PROJEKT.PJprojektnr, PROJEKT.PJbereich, PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJgarantie, PROJEKT.PJsachb, " & _
                         " GEWERKE.GEWgewerknr, GEWERKE.GEWgewgruppe, GEWERKE.GEWbezeichnung, " & _
                         " ADRESSE1.ADsube as AD1sube, ADRESSE2.ADsube as AD2sube " & _
                         " FROM (((( WVERTRAG_BG INNER JOIN WVERTRAG ON WVERTRAG_BG.WVBwvnr = WVERTRAG.WVwvnr) " & _
                         " INNER JOIN PROJEKT on WVERTRAG.WVprojektnr = PROJEKT.PJprojektnr) " & _
                         " LEFT JOIN GEWERKE on WVERTRAG.WVprojektnr = GEWERKE.GEWprojektnr and WVERTRAG.WVbaulos = GEWERKE.GEWbaulos and WVERTRAG.WVgewgruppe = GEWERKE.GEWgewgruppe and WVERTRAG.WVgewerknr = GEWERKE.GEWgewerknr) " & _
                         " LEFT JOIN ADRESSE AS ADRESSE1 on WVERTRAG.WVadnr = ADRESSE1.ADadnr) " & _
                         " LEFT JOIN ADRESSE AS ADRESSE2 on WVERTRAG_BG.WVBadnrbank = ADRESSE2.ADadnr " & _
                         gSQLwhere


        cmdO = New OleDb.OleDbCommand(mySQL, GCON.syKonstanten.gCnn)
        myReader = cmdO.ExecuteReader

        While myReader.Read
            ' lKey starts at 0, so keys run 1, 2, 3 and onward in reading order; they are not
            ' taken from any column.
            lKey = lKey + 1
            myWVERTRAG_BG = New WVERTRAG_BG
            ' CheckDBNull converts each column to the type named by the enum value. This matters
            ' for the LEFT-joined columns further down, which are DBNull whenever no matching row
            ' exists.
            myWVERTRAG_BG.WVBwvnr = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBwvnr"), GCON.syKonstanten.enumObjectType.ClngType)
            myWVERTRAG_BG.WVBposnr = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBposnr"), GCON.syKonstanten.enumObjectType.ClngType)
            myWVERTRAG_BG.WVBgarantieart = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBgarantieart"), GCON.syKonstanten.enumObjectType.CStrType)
            myWVERTRAG_BG.WVBadnrbank = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBadnrbank"), GCON.syKonstanten.enumObjectType.ClngType)
            myWVERTRAG_BG.WVBadnrbankP = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBadnrbankP"), GCON.syKonstanten.enumObjectType.ClngType)
            myWVERTRAG_BG.WVBbetrag = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBbetrag"), GCON.syKonstanten.enumObjectType.CcurType)
            myWVERTRAG_BG.WVBdatausgestellt = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBdatausgestellt"), GCON.syKonstanten.enumObjectType.CdatType)
            myWVERTRAG_BG.WVBdatablauf = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBdatablauf"), GCON.syKonstanten.enumObjectType.CdatType)
            myWVERTRAG_BG.WVBdatrueckgabe = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBdatrueckgabe"), GCON.syKonstanten.enumObjectType.CdatType)
            myWVERTRAG_BG.WVBstoreid = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBstoreid"), GCON.syKonstanten.enumObjectType.ClngType)
            myWVERTRAG_BG.WVBloek = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBloek"), GCON.syKonstanten.enumObjectType.CStrType)
            myWVERTRAG_BG.WVBnummer = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBnummer"), GCON.syKonstanten.enumObjectType.CStrType)
            myWVERTRAG_BG.WVBbemerkung = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBbemerkung"), GCON.syKonstanten.enumObjectType.CStrType)
            myWVERTRAG_BG.WVBaeda = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBaeda"), GCON.syKonstanten.enumObjectType.CdatType)
            myWVERTRAG_BG.WVBaeuser = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBaeuser"), GCON.syKonstanten.enumObjectType.CStrType)
            myWVERTRAG_BG.WVBerda = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBerda"), GCON.syKonstanten.enumObjectType.CdatType)
            myWVERTRAG_BG.WVBeruser = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBeruser"), GCON.syKonstanten.enumObjectType.CStrType)
            myWVERTRAG_BG.WVBmaildat = GCON.syFunktionen.CheckDBNull(myReader.Item("WVBmaildat"), GCON.syKonstanten.enumObjectType.CdatType)

            ' AD1sube comes from the contract's address (WVadnr), and AD2sube from the bank's
            ' address given by WVBadnrbank.
            myWVERTRAG_BG._ADsube = GCON.syFunktionen.CheckDBNull(myReader.Item("AD1sube"), GCON.syKonstanten.enumObjectType.CStrType)
            myWVERTRAG_BG._ADsubeB = GCON.syFunktionen.CheckDBNull(myReader.Item("AD2sube"), GCON.syKonstanten.enumObjectType.CStrType)

            myWVERTRAG_BG._PJprojektnr = GCON.syFunktionen.CheckDBNull(myReader.Item("PJprojektnr"), GCON.syKonstanten.enumObjectType.ClngType)
            myWVERTRAG_BG._PJname = GCON.syFunktionen.CheckDBNull(myReader.Item("PJname"), GCON.syKonstanten.enumObjectType.CStrType)
            myWVERTRAG_BG._PJkurzzeichen = GCON.syFunktionen.CheckDBNull(myReader.Item("PJkurzzeichen"), GCON.syKonstanten.enumObjectType.CStrType)
            myWVERTRAG_BG._PJgarantie = GCON.syFunktionen.CheckDBNull(myReader.Item("PJgarantie"), GCON.syKonstanten.enumObjectType.CdatType)
            myWVERTRAG_BG._PJbereich = GCON.syFunktionen.CheckDBNull(myReader.Item("PJbereich"), GCON.syKonstanten.enumObjectType.CStrType)
            myWVERTRAG_BG._PJsachb = GCON.syFunktionen.CheckDBNull(myReader.Item("PJsachb"), GCON.syKonstanten.enumObjectType.CStrType)
            ' Trade group and trade number are joined with a dot, so group 3 and number 12 give
            ' "3.12".
            myWVERTRAG_BG._GEWgewerk = GCON.syFunktionen.CheckDBNull(myReader.Item("GEWgewgruppe"), GCON.syKonstanten.enumObjectType.CStrType) & "." & GCON.syFunktionen.CheckDBNull(myReader.Item("GEWgewerknr"), GCON.syKonstanten.enumObjectType.CStrType)
            myWVERTRAG_BG._GEWbezeichnung = GCON.syFunktionen.CheckDBNull(myReader.Item("GEWbezeichnung"), GCON.syKonstanten.enumObjectType.CStrType)


            lstWVERTRAG_BG.Add(lKey, myWVERTRAG_BG)
        End While
        myReader.Close()


        Exit Sub

Fehler:
        ' The sub ends here without rethrowing, so the caller gets no error back and may be left
        ' with a partly filled list.
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Load_WVERTRAG_BG")
    End Sub

    ''' <summary>
    ''' The argument is used as a key into the list, whose keys are the 1-based load positions from
    ''' lKey. It therefore selects the guarantee at that position rather than matching the WVBwvnr
    ''' column; for example, 2 returns the second row read.
    ''' </summary>
    Public Function Get_WVERTRAG_BG(ByVal mWVBwvnr As Long) As WVERTRAG_BG

        Try
            ' The non-generic SortedList indexer yields Nothing for a key that is not present, and
            ' the Catch turns any exception into Nothing as well.
            Return CType(lstWVERTRAG_BG(mWVBwvnr), WVERTRAG_BG)
        Catch
            Return Nothing
        End Try

    End Function

    Public Property Count_WVERTRAG_BG() As Long
        Get
            ' Counts the guarantees stored by the last load; after a failed load, this counts only
            ' the rows read before the error.
            Return lstWVERTRAG_BG.Count
        End Get
        Set(ByVal value As Long)

        End Set
    End Property

End Class
