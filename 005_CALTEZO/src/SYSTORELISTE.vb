Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen
Public Class SYSTOREListe
    ''' <summary>
    ''' Holds the loaded SYSTORE records, keyed by a running row number (1, 2, 3, …) in the order
    ''' the rows were read, not by any database id, so the keys always run from 1 to Count.
    ''' </summary>
    Private lstSYSTORE As SortedList
    ''' <summary>
    ''' Creates the list at construction, so Get_SYSTORE and Count_SYSTORE work before any load and
    ''' simply find no entries.
    ''' </summary>
    Public Sub New()
        lstSYSTORE = New SortedList
    End Sub
    ''' <summary>
    ''' Replaces the list contents with the SYSTORE rows linked to one document area, chosen by
    ''' nBereich; gSQLlimit is placed between SELECT and the column list (for example "TOP 50 "),
    ''' and gSQLwhere is appended verbatim, so it must carry its own WHERE/ORDER BY keywords and
    ''' leading space.
    ''' </summary>
    Public Sub Load_SYSTORE_Liste(nBereich As String, gSQLlimit As String, gSQLwhere As String)
        'Ladet Datensätze aus SYSTORE
        Dim tmpstringZeile As Long
        Dim tmpSYSTORE As SYSTORE
        ' Row counter that becomes the list key; it starts at 0 so the first row read gets key 1.
        tmpstringZeile = 0
        ' Clearing happens before the error handler is armed, so the list is emptied even when the
        ' query later fails; after a failure it holds only the rows added before the error.
        lstSYSTORE.Clear()
        On Error GoTo Fehler
        Dim stSQL As String
        ' Each area code joins its own DOK_ link table to SYSTORE on that table's store-id column;
        ' any code not listed leaves stSQL empty, so the command fails and the handler below shows
        ' the message.
        Select Case nBereich
            Case "AR"
                stSQL = "SELECT " & gSQLlimit & " * FROM DOK_AR INNER JOIN SYSTORE ON DOK_AR.DARstoreid = SYSTORE.STstoreid " & gSQLwhere
            Case "AD"
                stSQL = "SELECT " & gSQLlimit & " * FROM DOK_AD INNER JOIN SYSTORE ON DOK_AD.DADstoreid = SYSTORE.STstoreid " & gSQLwhere
            Case "GF"
                stSQL = "SELECT " & gSQLlimit & " * FROM DOK_GF INNER JOIN SYSTORE ON DOK_GF.DGFstoreid = SYSTORE.STstoreid " & gSQLwhere
            Case "GW"
                stSQL = "SELECT " & gSQLlimit & " * FROM DOK_GEW INNER JOIN SYSTORE ON DOK_GEW.DGWstoreid = SYSTORE.STstoreid " & gSQLwhere
            Case "KV"
                stSQL = "SELECT " & gSQLlimit & " * FROM DOK_KV INNER JOIN SYSTORE ON DOK_KV.DVKstoreid = SYSTORE.STstoreid " & gSQLwhere
            Case "MG"
                stSQL = "SELECT " & gSQLlimit & " * FROM DOK_MNG INNER JOIN SYSTORE ON DOK_MNG.DMGstoreid = SYSTORE.STstoreid " & gSQLwhere
            Case "WV"
                stSQL = "SELECT " & gSQLlimit & " * FROM DOK_WV INNER JOIN SYSTORE ON DOK_WV.DWVstoreid = SYSTORE.STstoreid " & gSQLwhere
            Case "MV"
                stSQL = "SELECT " & gSQLlimit & " * FROM DOK_MV INNER JOIN SYSTORE ON DOK_MV.DMVstoreid = SYSTORE.STstoreid " & gSQLwhere
            ' "XX" reads SYSTORE alone, so no area-specific column is available and the second
            ' Select Case below sets nothing extra for it.
            Case "XX"
                stSQL = "SELECT " & gSQLlimit & " * FROM SYSTORE " & gSQLwhere
        End Select

        ' Runs on the shared connection gCnn, which must already be open; the reader is the only
        ' resource this method closes itself.
        Dim sysCommand As New OleDbCommand(stSQL, gCnn)
        Dim sysreader As OleDbDataReader = sysCommand.ExecuteReader()

        Do While sysreader.Read()
            tmpstringZeile = tmpstringZeile + 1
            tmpSYSTORE = New SYSTORE
            ' Every row fills the same SYSTORE fields through CheckDBNull with the target type, so
            ' database nulls are turned into typed values instead of raising; a column missing
            ' from the result set raises an error and jumps to Fehler.
            tmpSYSTORE.STstoreid = CheckDBNull(sysreader("STstoreid"), enumObjectType.TypeLong)
            tmpSYSTORE.SThnr = CheckDBNull(sysreader("SThnr"), enumObjectType.TypeLong)
            tmpSYSTORE.STtitel = CheckDBNull(sysreader("STtitel"), enumObjectType.TypeString)
            tmpSYSTORE.STdescription = CheckDBNull(sysreader("STdescription"), enumObjectType.TypeString)
            tmpSYSTORE.STdatum = CheckDBNull(sysreader("STdatum"), enumObjectType.TypeDate)
            tmpSYSTORE.STfileorig = CheckDBNull(sysreader("STfileorig"), enumObjectType.TypeString)
            tmpSYSTORE.STfilename = CheckDBNull(sysreader("STfilename"), enumObjectType.TypeString)
            tmpSYSTORE.STfilesize = CheckDBNull(sysreader("STfilesize"), enumObjectType.TypeLong)
            tmpSYSTORE.STfiletype = CheckDBNull(sysreader("STfiletype"), enumObjectType.TypeString)
            tmpSYSTORE.SThash = CheckDBNull(sysreader("SThash"), enumObjectType.TypeString)
            tmpSYSTORE.STrevision = CheckDBNull(sysreader("STrevision"), enumObjectType.TypeLong)
            tmpSYSTORE.STcheckout = CheckDBNull(sysreader("STcheckout"), enumObjectType.TypeInt)
            tmpSYSTORE.STstoremode = CheckDBNull(sysreader("STstoremode"), enumObjectType.TypeString)
            tmpSYSTORE.STklasse = CheckDBNull(sysreader("STklasse"), enumObjectType.TypeString)
            tmpSYSTORE.STflrid = CheckDBNull(sysreader("STflrid"), enumObjectType.TypeLong)
            tmpSYSTORE.STinaktiv = CheckDBNull(sysreader("STinaktiv"), enumObjectType.TypeInt)
            tmpSYSTORE.STweb = CheckDBNull(sysreader("STweb"), enumObjectType.TypeInt)
            tmpSYSTORE.STcloud = CheckDBNull(sysreader("STcloud"), enumObjectType.TypeInt)
            tmpSYSTORE.STnext = CheckDBNull(sysreader("STnext"), enumObjectType.TypeLong)
            tmpSYSTORE.STprev = CheckDBNull(sysreader("STprev"), enumObjectType.TypeLong)
            tmpSYSTORE.STfreidat = CheckDBNull(sysreader("STfreidat"), enumObjectType.TypeDate)
            tmpSYSTORE.STfreiusr = CheckDBNull(sysreader("STfreiusr"), enumObjectType.TypeString)
            tmpSYSTORE.STloek = CheckDBNull(sysreader("STloek"), enumObjectType.TypeString)
            tmpSYSTORE.STaeda = CheckDBNull(sysreader("STaeda"), enumObjectType.TypeDate)
            tmpSYSTORE.STaeuser = CheckDBNull(sysreader("STaeuser"), enumObjectType.TypeString)
            tmpSYSTORE.STerda = CheckDBNull(sysreader("STerda"), enumObjectType.TypeDate)
            tmpSYSTORE.STeruser = CheckDBNull(sysreader("STeruser"), enumObjectType.TypeString)
            ' Copies the key of the owning record from the joined DOK_ table into the matching
            ' underscore field, e.g. for "KV" the DOK_KV column DVKvertragsnr goes into
            ' _KVKvertragsnr; the code here must match the one used to build the query, or the
            ' column is not in the result.
            Select Case nBereich
                Case "AR"
                    tmpSYSTORE._ARKarechnungsnr = CheckDBNull(sysreader("DARrechnungsnr"), enumObjectType.TypeLong)
                Case "AD"
                    tmpSYSTORE._ADadnr = CheckDBNull(sysreader("DADadnr"), enumObjectType.TypeLong)
                Case "GF"
                    tmpSYSTORE._GFgfnummer = CheckDBNull(sysreader("DGFgfnummer"), enumObjectType.TypeLong)
                Case "GW"
                    tmpSYSTORE._GEWprojektnr = CheckDBNull(sysreader("DGWprojektnr"), enumObjectType.TypeLong)
                    tmpSYSTORE._GEWbaulos = CheckDBNull(sysreader("DGWbaulos"), enumObjectType.TypeString)
                    tmpSYSTORE._GEWgewgruppe = CheckDBNull(sysreader("DGWgewgruppe"), enumObjectType.TypeString)
                    tmpSYSTORE._GEWgewerknr = CheckDBNull(sysreader("DGWgewerknr"), enumObjectType.TypeString)
                Case "KV"
                    tmpSYSTORE._KVKvertragsnr = CheckDBNull(sysreader("DVKvertragsnr"), enumObjectType.TypeLong)
                Case "MG"
                    tmpSYSTORE._MNGid = CheckDBNull(sysreader("DMGmngid"), enumObjectType.TypeLong)
                Case "WV"
                    tmpSYSTORE._WVwvnr = CheckDBNull(sysreader("DWVwvnr"), enumObjectType.TypeLong)
                Case "MV"
                    tmpSYSTORE._MVKvertragsnr = CheckDBNull(sysreader("DMVvertragsnr"), enumObjectType.TypeLong)
            End Select
            ' With the list cleared and the counter starting at 0, keys are always new, so
            ' SortedList.Add cannot hit a duplicate here.
            lstSYSTORE.Add(tmpstringZeile, tmpSYSTORE)
        Loop
        ' Normal exit closes the reader and leaves before the handler, so the message box appears
        ' only on an error.
        sysreader.Close()
        Exit Sub
' Errors are not passed on to the caller: the reader is closed if it was opened, and the message
' box is the only signal, so a caller cannot tell an empty result from a failed one by the list
' alone.
Fehler:
        If sysreader IsNot Nothing AndAlso Not sysreader.IsClosed Then sysreader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_SYSTORE")
    End Sub
    ''' <summary>
    ''' Appends, without clearing, SYSTORE rows reached through a chain of joins: "AD1"–"AD3" follow
    ''' an address to its contracts and their documents, while "KV", "MV" and "WV" follow a
    ''' contract's addresses to the address documents in DOK_AD; gSQLlimit is not used in these
    ''' queries.
    ''' </summary>
    Public Sub Load_SYSTORE_Liste_zusatz(nBereich As String, gSQLlimit As String, gSQLwhere As String)
        'Ladet erweiterten Datensätze auf Basis der in SYSTORE
        On Error GoTo Fehler
        Dim tmpSYSTORE As SYSTORE
        Dim stSQL As String
        Select Case nBereich
            Case "AD1"
                ' The OR in the join matches an address against any of the contract's address
                ' columns; a document can therefore come back once per matching address/contract
                ' pair and is then added once for each row.
                stSQL = "SELECT ADadnr, KVKvertragsnr, sySTORE.* from (((ADRESSE inner join KVERTRAG on (ADRESSE.ADadnr = KVERTRAG.KVKadnr or ADRESSE.ADadnr = KVERTRAG.KVKadnr2 or ADRESSE.ADadnr = KVERTRAG.KVKadnr3)) inner join DOK_KV on KVERTRAG.KVKvertragsnr = DOK_KV.DVKvertragsnr) inner join sySTORE on DOK_KV.DVKstoreid = sySTORE.STstoreid) " & gSQLwhere
            Case "AD2"
                stSQL = "SELECT ADadnr, WVwvnr, sySTORE.* from (((ADRESSE inner join WVERTRAG on ADRESSE.ADadnr = WVERTRAG.WVadnr) inner join DOK_WV on WVERTRAG.Wvwvnr = DOK_WV.DWVwvnr) inner join sySTORE on DOK_WV.DWVstoreid = sySTORE.STstoreid) " & gSQLwhere
            Case "AD3"
                stSQL = "SELECT ADadnr, MVKvertragsnr, sySTORE.* from (((ADRESSE inner join MVERTRAG on (ADRESSE.ADadnr = MVERTRAG.MVKadnr or ADRESSE.ADadnr = MVERTRAG.MVKadnr2 or ADRESSE.ADadnr = MVERTRAG.MVKadnr3 or ADRESSE.ADadnr = MVERTRAG.MVKadnr4)) inner join DOK_MV on MVERTRAG.MVKvertragsnr = DOK_MV.DMVvertragsnr) inner join sySTORE on DOK_MV.DMVstoreid = sySTORE.STstoreid) " & gSQLwhere
            Case "KV"
                ' Joins DOK_AD to the contract through any of its address columns, so the result
                ' holds documents filed under each party of the contract together with that
                ' contract's number.
                stSQL = "SELECT KVKadnr, KVKadnr2, KVKadnr3, KVKvertragsnr, sySTORE.* from ((KVERTRAG inner join DOK_AD on (KVERTRAG.KVKadnr = DOK_AD.DADadnr or KVERTRAG.KVKadnr2 = DOK_AD.DADadnr or KVERTRAG.KVKadnr3 = DOK_AD.DADadnr))inner join sySTORE on DOK_AD.DADstoreid = sySTORE.STstoreid)" & gSQLwhere
            Case "MV"
                stSQL = "SELECT MVKadnr, MVKadnr2, MVKadnr3, MVKadnr4, MVKvertragsnr, sySTORE.* from ((MVERTRAG inner join DOK_AD on (MVERTRAG.MVKadnr = DOK_AD.DADadnr or MVERTRAG.MVKadnr2 = DOK_AD.DADadnr or MVERTRAG.MVKadnr3 = DOK_AD.DADadnr or MVERTRAG.MVKadnr4 = DOK_AD.DADadnr))inner join sySTORE on DOK_AD.DADstoreid = sySTORE.STstoreid)" & gSQLwhere
            Case "WV"
                stSQL = "SELECT WVadnr, WVwvnr, sySTORE.* from ((WVERTRAG inner join DOK_AD on WVERTRAG.WVadnr = DOK_AD.DADadnr)inner join sySTORE on DOK_AD.DADstoreid = sySTORE.STstoreid)" & gSQLwhere
        End Select

        ' Same shared connection as Load_SYSTORE_Liste; an area code not listed above leaves stSQL
        ' empty, and the failure is reported by the handler.
        Dim sysCommand As New OleDbCommand(stSQL, gCnn)
        Dim sysreader As OleDbDataReader = sysCommand.ExecuteReader()

        ' Numbering continues after the current last key: with 12 entries loaded the first
        ' appended row gets key 13, which keeps keys unique because they always run from 1 to
        ' Count.
        Dim tmpstringZeile As Long = lstSYSTORE.Count()
        Do While sysreader.Read()
            tmpstringZeile = tmpstringZeile + 1
            tmpSYSTORE = New SYSTORE
            ' Same field mapping as in Load_SYSTORE_Liste, because every query here selects
            ' sySTORE.* alongside the extra key columns.
            tmpSYSTORE.STstoreid = CheckDBNull(sysreader("STstoreid"), enumObjectType.TypeLong)
            tmpSYSTORE.SThnr = CheckDBNull(sysreader("SThnr"), enumObjectType.TypeLong)
            tmpSYSTORE.STtitel = CheckDBNull(sysreader("STtitel"), enumObjectType.TypeString)
            tmpSYSTORE.STdescription = CheckDBNull(sysreader("STdescription"), enumObjectType.TypeString)
            tmpSYSTORE.STdatum = CheckDBNull(sysreader("STdatum"), enumObjectType.TypeDate)
            tmpSYSTORE.STfileorig = CheckDBNull(sysreader("STfileorig"), enumObjectType.TypeString)
            tmpSYSTORE.STfilename = CheckDBNull(sysreader("STfilename"), enumObjectType.TypeString)
            tmpSYSTORE.STfilesize = CheckDBNull(sysreader("STfilesize"), enumObjectType.TypeLong)
            tmpSYSTORE.STfiletype = CheckDBNull(sysreader("STfiletype"), enumObjectType.TypeString)
            tmpSYSTORE.SThash = CheckDBNull(sysreader("SThash"), enumObjectType.TypeString)
            tmpSYSTORE.STrevision = CheckDBNull(sysreader("STrevision"), enumObjectType.TypeLong)
            tmpSYSTORE.STcheckout = CheckDBNull(sysreader("STcheckout"), enumObjectType.TypeInt)
            tmpSYSTORE.STstoremode = CheckDBNull(sysreader("STstoremode"), enumObjectType.TypeString)
            tmpSYSTORE.STklasse = CheckDBNull(sysreader("STklasse"), enumObjectType.TypeString)
            tmpSYSTORE.STflrid = CheckDBNull(sysreader("STflrid"), enumObjectType.TypeLong)
            tmpSYSTORE.STinaktiv = CheckDBNull(sysreader("STinaktiv"), enumObjectType.TypeInt)
            tmpSYSTORE.STweb = CheckDBNull(sysreader("STweb"), enumObjectType.TypeInt)
            tmpSYSTORE.STcloud = CheckDBNull(sysreader("STcloud"), enumObjectType.TypeInt)
            tmpSYSTORE.STnext = CheckDBNull(sysreader("STnext"), enumObjectType.TypeLong)
            tmpSYSTORE.STprev = CheckDBNull(sysreader("STprev"), enumObjectType.TypeLong)
            tmpSYSTORE.STfreidat = CheckDBNull(sysreader("STfreidat"), enumObjectType.TypeDate)
            tmpSYSTORE.STfreiusr = CheckDBNull(sysreader("STfreiusr"), enumObjectType.TypeString)
            tmpSYSTORE.STloek = CheckDBNull(sysreader("STloek"), enumObjectType.TypeString)
            tmpSYSTORE.STaeda = CheckDBNull(sysreader("STaeda"), enumObjectType.TypeDate)
            tmpSYSTORE.STaeuser = CheckDBNull(sysreader("STaeuser"), enumObjectType.TypeString)
            tmpSYSTORE.STerda = CheckDBNull(sysreader("STerda"), enumObjectType.TypeDate)
            tmpSYSTORE.STeruser = CheckDBNull(sysreader("STeruser"), enumObjectType.TypeString)

            ' The extra columns selected per area are read here; the names must match those in the
            ' SELECT for the same code.
            Select Case nBereich
                Case "AD1"
                    tmpSYSTORE._ADadnr = CheckDBNull(sysreader("ADadnr"), enumObjectType.TypeLong)
                    tmpSYSTORE._KVKvertragsnr = CheckDBNull(sysreader("KVKvertragsnr"), enumObjectType.TypeLong)
                Case "AD2"
                    tmpSYSTORE._ADadnr = CheckDBNull(sysreader("ADadnr"), enumObjectType.TypeLong)
                    tmpSYSTORE._WVwvnr = CheckDBNull(sysreader("WVwvnr"), enumObjectType.TypeLong)
                Case "AD3"
                    tmpSYSTORE._ADadnr = CheckDBNull(sysreader("ADadnr"), enumObjectType.TypeLong)
                    tmpSYSTORE._MVKvertragsnr = CheckDBNull(sysreader("MVKvertragsnr"), enumObjectType.TypeLong)
                Case "KV"
                    ' The address number is the first non-zero value among the contract's address
                    ' columns, checked in order.
                    tmpSYSTORE._ADadnr = CheckDBNull(sysreader("KVKadnr"), enumObjectType.TypeLong)
                    ' Example: KVKadnr reads 0 and KVKadnr2 reads 57, so _ADadnr becomes 57 and
                    ' KVKadnr3 is not consulted; if all three read 0, _ADadnr stays 0.
                    If tmpSYSTORE._ADadnr = 0 Then tmpSYSTORE._ADadnr = CheckDBNull(sysreader("KVKadnr2"), enumObjectType.TypeLong)
                    If tmpSYSTORE._ADadnr = 0 Then tmpSYSTORE._ADadnr = CheckDBNull(sysreader("KVKadnr3"), enumObjectType.TypeLong)
                    tmpSYSTORE._KVKvertragsnr = CheckDBNull(sysreader("KVKvertragsnr"), enumObjectType.TypeLong)
                Case "MV"
                    tmpSYSTORE._ADadnr = CheckDBNull(sysreader("MVKadnr"), enumObjectType.TypeLong)
                    If tmpSYSTORE._ADadnr = 0 Then tmpSYSTORE._ADadnr = CheckDBNull(sysreader("MVKadnr2"), enumObjectType.TypeLong)
                    If tmpSYSTORE._ADadnr = 0 Then tmpSYSTORE._ADadnr = CheckDBNull(sysreader("MVKadnr3"), enumObjectType.TypeLong)
                    If tmpSYSTORE._ADadnr = 0 Then tmpSYSTORE._ADadnr = CheckDBNull(sysreader("MVKadnr4"), enumObjectType.TypeLong)
                    tmpSYSTORE._MVKvertragsnr = CheckDBNull(sysreader("MVKvertragsnr"), enumObjectType.TypeLong)
                Case "WV"
                    tmpSYSTORE._ADadnr = CheckDBNull(sysreader("WVadnr"), enumObjectType.TypeLong)
                    tmpSYSTORE._WVwvnr = CheckDBNull(sysreader("WVwvnr"), enumObjectType.TypeLong)
            End Select
            ' Rows are appended after the existing ones, so records from Load_SYSTORE_Liste and
            ' from one or more calls of this method can sit in the same list.
            lstSYSTORE.Add(tmpstringZeile, tmpSYSTORE)
        Loop
        sysreader.Close()
        Exit Sub
' Same recovery as in Load_SYSTORE_Liste: close the reader if it is open and report; nothing is
' removed from or rolled back in the list.
Fehler:
        If sysreader IsNot Nothing AndAlso Not sysreader.IsClosed Then sysreader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_SYSTORE")
    End Sub
    ''' <summary>
    ''' Looks up an entry by its list key, which is the running row number assigned during loading;
    ''' the argument is compared with those keys, not with the STstoreid stored inside the records.
    ''' </summary>
    Public Function Get_SYSTORE(mSTstoreid As Long) As SYSTORE
        Try
            ' The non-generic SortedList returns Nothing for a key it does not hold, and any
            ' exception from the lookup is also turned into Nothing, so callers must test for
            ' Nothing.
            Get_SYSTORE = lstSYSTORE(mSTstoreid)
        Catch
            Get_SYSTORE = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Because keys always run from 1 to Count, the value read here is also the highest valid key
    ''' for Get_SYSTORE.
    ''' </summary>
    Public Property Count_SYSTORE As Long
        Get
            Count_SYSTORE = lstSYSTORE.Count
        End Get
        Set(value As Long)

        End Set
    End Property
End Class
