Option Strict Off
Option Explicit On

Imports GCON.syKonstanten

''' <summary>
''' Holds one loaded result set of GFALL_VTL objects. Each Load method rebuilds it from the shared
''' gCnn connection, and callers then read entries by key or ask for the count.
''' </summary>
Public Class GFALL_VTLListe
    ''' <summary>
    ''' Keys are Long positions 1..n, assigned in read order by whichever loader ran last. Every
    ''' loader clears the list first, so results from an earlier load never mix with new ones.
    ''' </summary>
    Private lstGFALL_VTL As System.Collections.SortedList

    Public Sub New()
        ' Creating the list here lets Get_GFALL_VTL, Clear and Count_GFALL_VTL run before any
        ' load. On the empty list they give Nothing or 0.
        lstGFALL_VTL = New System.Collections.SortedList
    End Sub
    ''' <summary>
    ''' Full loader. It joins each GFALL_VTL row to its address, that address's linked ADRESSE1 row,
    ''' GFALL, PROJEKT and GFALL_VORLAGE. It applies the copy filter and the confidentiality filter,
    ''' then fills one GFALL_VTL object per kept row. gSQLlimit goes right after SELECT, and the
    ''' processed gSQLwhere is appended after the joins.
    ''' </summary>
    Public Sub Load_GFALL_VTL_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, ByVal nAlle As Boolean)

        Dim clsObj As GFALL_VTL
        Dim cmdDB As System.Data.OleDb.OleDbCommand
        Dim readerDB As System.Data.OleDb.OleDbDataReader
        Dim gSQLstring As String
        Dim lngCount As Long

        With lstGFALL_VTL
            .Clear()
            ' An empty condition leaves the list cleared and returns before any query. Callers get
            ' Count 0 instead of every row of the table.
            If gSQLwhere = "" Then Exit Sub

            ' This is set only after Clear, so any runtime error from here on jumps to Err_Load.
            ' Entries added before the error stay in the list.
            On Error GoTo Err_Load

            ' Only this loader passes the caller's condition through gSQLwhereComplete, with the
            ' column name GFVprojektnr, before appending it.
            gSQLwhere = A_BO.gSQLwhereComplete("GFVprojektnr", gSQLwhere)

            ' TMNid comes from a correlated subquery that takes one WIEDERVORLAGE row with
            ' TMNerledigt = 0 for the same case number, or NULL if there is none. ADRESSE is an
            ' INNER JOIN, so rows whose GFVadnr matches no address are never returned. The other
            ' joins are LEFT JOINs, so a missing GFALL, PROJEKT or template row gives NULL columns
            ' instead of dropping the row.
            gSQLstring = "SELECT " & gSQLlimit & " (SELECT TOP 1 TMNid from WIEDERVORLAGE WHERE GFALL_VTL.GFVgfnummer = WIEDERVORLAGE.TMNgfnummer and TMNerledigt = 0) as TMNid, GFALL_VTL.*, ADRESSE.ADadnr, ADRESSE.ADsube, ADRESSE.ADemail, ADRESSE.ADland, ADRESSE.ADplz, ADRESSE.ADort, ADRESSE.ADfadnr, ADRESSE.ADadtype, ADRESSE1.ADadnr as AD1adnr, ADRESSE1.ADsube as AD1sube, ADRESSE1.ADemail as AD1email, ADRESSE1.ADland as AD1land, ADRESSE1.ADplz as AD1plz, ADRESSE1.ADort as AD1ort, ADRESSE1.ADfadnr as AD1fadnr, ADRESSE1.ADadtype as AD1adtype, GFALL.GFprojektnr, GFALL.GFeinheitennr, GFALL.GFbezeichnung, GFALL.GFbemerkung, GFALL.GFdatum, GFALL.GFkategorie, GFALL.GFklasse, GFALL.GFfiletype, GFALL.GFlink, GFALL.GFkvertragsnr, GFALL.GFmvertragsnr, GFALL.GFwvertragsnr, GFALL.GFerposnr, GFALL.GFmangelid, GFALL.GFgfvorlagenr, GFALL.GFvertraulich, GFALL.GFeruser, GFALL.GFaeuser, GFALL.GFerda, GFALL.GFaeda, GFALL.GFdocs, GFALL.GFAstoreid, PROJEKT.PJprojektnr, PROJEKT.PJkurzzeichen, PROJEKT.PJname, GFALL_VORLAGE.GVLgfvorlagenr, GFALL_VORLAGE.GVLbezeichnung FROM ((((GFALL_VTL INNER JOIN ADRESSE as ADRESSE ON GFALL_VTL.GFVadnr = ADRESSE.ADadnr) LEFT JOIN ADRESSE as ADRESSE1 on ADRESSE.ADfadnr = ADRESSE1.ADadnr) LEFT JOIN GFALL on GFALL_VTL.GFVgfnummer = GFALL.GFgfnummer) LEFT JOIN PROJEKT on GFALL.GFprojektnr = PROJEKT.PJprojektnr) LEFT JOIN GFALL_VORLAGE on GFALL.GFgfvorlagenr = GFALL_VORLAGE.GVLgfvorlagenr " & gSQLwhere

            ' gCnn is the shared connection. The reader opened on it must be closed, below or in
            ' Err_Load, before another reader can be opened on that connection through OleDb.
            cmdDB = New System.Data.OleDb.OleDbCommand(gSQLstring, gCnn)

            readerDB = cmdDB.ExecuteReader

            Do While readerDB.Read

                ' With nAlle True every row passes. Otherwise rows flagged GFVkopie are skipped,
                ' and skipped rows do not increase lngCount.
                If nAlle = True Or GCON.syFunktionen.CheckDBNull(readerDB("GFVkopie"), enumObjectType.CEnmBoolean) = False Then

                    ' A row with GFvertraulich above "0" is kept only for its creator or for a
                    ' user whose gUSRvertraulich reaches that level. Everyone else jumps to
                    ' LoopEnd. Example: level "2" with gUSRvertraulich 3 is kept; with
                    ' gUSRvertraulich 1 and a different GFeruser it is skipped.
                    If GCON.syFunktionen.CheckDBNull(readerDB("GFvertraulich"), enumObjectType.CEnmString) > "0" Then 'gesichert >0 =1 2 oder 3
                        ' The creator test compares GFeruser with the current gWinUser. A match
                        ' keeps the row whatever gUSRvertraulich holds.
                        If GCON.syFunktionen.CheckDBNull(readerDB("GFeruser"), enumObjectType.CEnmString) = gWinUser Then
                            'ausnahme user darf eigene sehen
                        ElseIf gUSRvertraulich >= GCON.syFunktionen.CheckDBNull(readerDB("GFvertraulich"), enumObjectType.CEnmString) Then
                            ' ausnahme prüfen
                        Else
                            ' Jumps past object creation and Add to the end of the loop, so this
                            ' row gets neither an object nor a key.
                            GoTo LoopEnd
                        End If

                    End If

                    ' Counting only kept rows keeps the keys contiguous. If rows 1 and 3 pass and
                    ' row 2 is filtered out, they are stored under keys 1 and 2.
                    lngCount += 1
                    clsObj = New GFALL_VTL
                    clsObj.GFVgfnummer = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVgfnummer"), enumObjectType.CEnmLong))
                    clsObj.GFVadnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVadnr"), enumObjectType.CEnmLong))
                    clsObj.GFVprojektnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVprojektnr"), enumObjectType.CEnmLong))
                    clsObj.GFVeinheitennr = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVeinheitennr"), enumObjectType.CEnmString))
                    clsObj.GFVkvertragsnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVkvertragsnr"), enumObjectType.CEnmLong))
                    clsObj.GFVwvertragsnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVwvertragsnr"), enumObjectType.CEnmLong))
                    clsObj.GFVsort = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVsort"), enumObjectType.CEnmString))
                    clsObj.GFVzuskennz = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVzuskennz"), enumObjectType.CEnmString))
                    ' Under VB conversion rules CInt turns True into -1 and False into 0. So if
                    ' CheckDBNull returns a Boolean, GFVkopie and GFVnomail hold those values.
                    clsObj.GFVkopie = CInt(GCON.syFunktionen.CheckDBNull(readerDB("GFVkopie"), enumObjectType.CEnmBoolean))
                    clsObj.GFVnomail = CInt(GCON.syFunktionen.CheckDBNull(readerDB("GFVnomail"), enumObjectType.CEnmBoolean))
                    clsObj.GFVkaeufer = CInt(GCON.syFunktionen.CheckDBNull(readerDB("GFVkaeufer"), enumObjectType.CEnmLong))
                    clsObj.GFVprojektnrTST = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVprojektnrTST"), enumObjectType.CEnmLong))
                    clsObj.GFVeinheitenTST = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVeinheitenTST"), enumObjectType.CEnmString))
                    clsObj.GFVerstdat = CDate(GCON.syFunktionen.CheckDBNull(readerDB("GFVerstdat"), enumObjectType.CEnmDatumTime))
                    clsObj.GFVloek = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVloek"), enumObjectType.CEnmString))
                    clsObj.GFVaeda = CDate(GCON.syFunktionen.CheckDBNull(readerDB("GFVaeda"), enumObjectType.CEnmDatumTime))
                    clsObj.GFVaeuser = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVaeuser"), enumObjectType.CEnmString))
                    clsObj.GFVerda = CDate(GCON.syFunktionen.CheckDBNull(readerDB("GFVerda"), enumObjectType.CEnmDatumTime))
                    clsObj.GFVeruser = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVeruser"), enumObjectType.CEnmString))

                    ' The primary address fields are filled first; country, postcode and city may
                    ' be overwritten just below.
                    clsObj._ADsube = CStr(GCON.syFunktionen.CheckDBNull(readerDB("ADsube"), enumObjectType.CEnmString))
                    clsObj._ADemail = CStr(GCON.syFunktionen.CheckDBNull(readerDB("ADemail"), enumObjectType.CEnmString))
                    clsObj._ADland = CStr(GCON.syFunktionen.CheckDBNull(readerDB("ADland"), enumObjectType.CEnmString))
                    clsObj._ADplz = CStr(GCON.syFunktionen.CheckDBNull(readerDB("ADplz"), enumObjectType.CEnmString))
                    clsObj._ADort = CStr(GCON.syFunktionen.CheckDBNull(readerDB("ADort"), enumObjectType.CEnmString))

                    ' The linked ADRESSE1 row supplies country, postcode and city when three
                    ' things hold: the address is linked (ADfadnr > 0), it is not of type "F", and
                    ' the row's GFVzuskennz is not "P". Name and email always stay from the
                    ' primary address. Example: ADfadnr 12, ADadtype "P" and GFVzuskennz "" take
                    ' AD1land, AD1plz and AD1ort from address 12.
                    If GCON.syFunktionen.CheckDBNull(readerDB("ADfadnr"), enumObjectType.CEnmLong) > 0 And GCON.syFunktionen.CheckDBNull(readerDB("ADadtype"), enumObjectType.CEnmString) <> "F" And GCON.syFunktionen.CheckDBNull(readerDB("GFVzuskennz"), enumObjectType.CEnmString) <> "P" Then
                        clsObj._ADland = CStr(GCON.syFunktionen.CheckDBNull(readerDB("AD1land"), enumObjectType.CEnmString))
                        clsObj._ADplz = CStr(GCON.syFunktionen.CheckDBNull(readerDB("AD1plz"), enumObjectType.CEnmString))
                        clsObj._ADort = CStr(GCON.syFunktionen.CheckDBNull(readerDB("AD1ort"), enumObjectType.CEnmString))
                    End If

                    ' Every address not of type "F" gets the linked name in _ADsubeF, even when
                    ' ADfadnr is 0 and the LEFT JOIN leaves AD1sube NULL. Type "F" addresses get
                    ' an empty string.
                    If GCON.syFunktionen.CheckDBNull(readerDB("ADadtype"), enumObjectType.CEnmString) <> "F" Then
                        clsObj._ADsubeF = CStr(GCON.syFunktionen.CheckDBNull(readerDB("AD1sube"), enumObjectType.CEnmString))
                    Else
                        clsObj._ADsubeF = ""
                    End If
                    ' GF, GVL and PJ values come from LEFT JOINs and are NULL when the case,
                    ' template or project row is missing. Each one still passes through
                    ' CheckDBNull before conversion.
                    clsObj._GFprojektnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFprojektnr"), enumObjectType.CEnmLong))
                    clsObj._GFeinheitennr = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFeinheitennr"), enumObjectType.CEnmString))
                    clsObj._GFbezeichnung = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFbezeichnung"), enumObjectType.CEnmString))
                    clsObj._GFbemerkung = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFbemerkung"), enumObjectType.CEnmString))
                    clsObj._GFdatum = CDate(GCON.syFunktionen.CheckDBNull(readerDB("GFdatum"), enumObjectType.CEnmDatumTime))
                    clsObj._GFkategorie = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFkategorie"), enumObjectType.CEnmString))
                    clsObj._GFklasse = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFklasse"), enumObjectType.CEnmString))
                    clsObj._GFfiletype = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFfiletype"), enumObjectType.CEnmString))
                    clsObj._GFlink = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFlink"), enumObjectType.CEnmString))
                    clsObj._GFkvertragsnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFkvertragsnr"), enumObjectType.CEnmLong))
                    clsObj._GFmvertragsnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFmvertragsnr"), enumObjectType.CEnmLong))
                    clsObj._GFwvertragsnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFwvertragsnr"), enumObjectType.CEnmLong))
                    clsObj._GFerposnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFerposnr"), enumObjectType.CEnmLong))
                    clsObj._GFmangelid = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFmangelid"), enumObjectType.CEnmLong))
                    clsObj._GFgfvorlagenr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFgfvorlagenr"), enumObjectType.CEnmLong))
                    clsObj._GFdocs = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFdocs"), enumObjectType.CEnmLong))
                    clsObj._GFaeda = CDate(GCON.syFunktionen.CheckDBNull(readerDB("GFaeda"), enumObjectType.CEnmDatumTime))
                    clsObj._GFaeuser = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFaeuser"), enumObjectType.CEnmString))
                    clsObj._GFerda = CDate(GCON.syFunktionen.CheckDBNull(readerDB("GFerda"), enumObjectType.CEnmDatumTime))
                    clsObj._GFeruser = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFeruser"), enumObjectType.CEnmString))
                    clsObj._GFAstoreid = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFAstoreid"), enumObjectType.CEnmLong))
                    clsObj._GVLbezeichnung = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GVLbezeichnung"), enumObjectType.CEnmString))
                    clsObj._PJkurzzeichen = CStr(GCON.syFunktionen.CheckDBNull(readerDB("PJkurzzeichen"), enumObjectType.CEnmString))
                    clsObj._PJname = CStr(GCON.syFunktionen.CheckDBNull(readerDB("PJname"), enumObjectType.CEnmString))
                    ' The subquery yields NULL here when the case has no open WIEDERVORLAGE entry.
                    clsObj._TMNid = CLng(GCON.syFunktionen.CheckDBNull(readerDB("TMNid"), enumObjectType.CEnmLong))

                    ' The key is the running count, not GFVgfnummer. Because lngCount only grows,
                    ' SortedList.Add never meets a duplicate key within one load.
                    .Add(lngCount, clsObj)


                End If
' Target of the confidentiality skip; it falls straight into Loop to read the next row.
LoopEnd:
            Loop

            ' Closing here frees gCnn for the next command. Exit Sub below keeps the success path
            ' out of Err_Load.
            readerDB.Close()

        End With

        Exit Sub
Err_Load:
        ' readerDB is still Nothing if the error came before ExecuteReader returned, hence the
        ' check. The user sees the error number and text, and the method returns with whatever was
        ' already loaded.
        If Not readerDB Is Nothing Then readerDB.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_GFALL_VTL_Liste")

    End Sub

    ''' <summary>
    ''' Lighter loader that joins only the two address tables and applies neither the copy filter
    ''' nor the confidentiality filter. It fills the GFV and address fields; GF, PJ, GVL and TMNid
    ''' stay at the object's defaults. gSQLlimit sits directly before GFALL_VTL.*, so a non-empty
    ''' limit needs its own trailing space, e.g. "TOP 50 ".
    ''' </summary>
    Public Sub Load_GFALL_VTL_Liste_OL(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim clsObj As GFALL_VTL
        Dim cmdDB As System.Data.OleDb.OleDbCommand
        Dim readerDB As System.Data.OleDb.OleDbDataReader
        Dim gSQLstring As String
        Dim lngCount As Long

        With lstGFALL_VTL
            .Clear()
            ' Same guard as the full loader: an empty condition returns an empty list without
            ' querying.
            If gSQLwhere = "" Then Exit Sub

            On Error GoTo Err_Load

            ' Unlike in the full loader, gSQLwhere is appended unchanged. It must therefore start
            ' with its own clause keyword, such as WHERE or ORDER BY.
            gSQLstring = "SELECT " & gSQLlimit & "GFALL_VTL.*, ADRESSE.ADadnr, ADRESSE.ADsube, ADRESSE.ADemail, ADRESSE.ADland, ADRESSE.ADplz, ADRESSE.ADort, ADRESSE.ADfadnr, ADRESSE.ADadtype, ADRESSE1.ADadnr as AD1adnr, ADRESSE1.ADsube as AD1sube, ADRESSE1.ADemail as AD1email, ADRESSE1.ADland as AD1land, ADRESSE1.ADplz as AD1plz, ADRESSE1.ADort as AD1ort, ADRESSE1.ADfadnr as AD1fadnr, ADRESSE1.ADadtype as AD1adtype FROM (GFALL_VTL INNER JOIN ADRESSE as ADRESSE ON GFALL_VTL.GFVadnr = ADRESSE.ADadnr) LEFT JOIN ADRESSE as ADRESSE1 on ADRESSE.ADfadnr = ADRESSE1.ADadnr " & gSQLwhere

            cmdDB = New System.Data.OleDb.OleDbCommand(gSQLstring, gCnn)

            readerDB = cmdDB.ExecuteReader

            ' Every returned row is added, so keys run 1..n in reader order.
            Do While readerDB.Read
                lngCount += 1
                clsObj = New GFALL_VTL
                clsObj.GFVgfnummer = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVgfnummer"), enumObjectType.CEnmLong))
                clsObj.GFVadnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVadnr"), enumObjectType.CEnmLong))
                clsObj.GFVprojektnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVprojektnr"), enumObjectType.CEnmLong))
                clsObj.GFVeinheitennr = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVeinheitennr"), enumObjectType.CEnmString))
                clsObj.GFVkvertragsnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVkvertragsnr"), enumObjectType.CEnmLong))
                clsObj.GFVwvertragsnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVwvertragsnr"), enumObjectType.CEnmLong))
                clsObj.GFVsort = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVsort"), enumObjectType.CEnmString))
                clsObj.GFVzuskennz = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVzuskennz"), enumObjectType.CEnmString))
                clsObj.GFVkopie = CInt(GCON.syFunktionen.CheckDBNull(readerDB("GFVkopie"), enumObjectType.CEnmBoolean))
                clsObj.GFVnomail = CInt(GCON.syFunktionen.CheckDBNull(readerDB("GFVnomail"), enumObjectType.CEnmBoolean))
                clsObj.GFVkaeufer = CInt(GCON.syFunktionen.CheckDBNull(readerDB("GFVkaeufer"), enumObjectType.CEnmLong))
                clsObj.GFVprojektnrTST = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVprojektnrTST"), enumObjectType.CEnmLong))
                clsObj.GFVeinheitenTST = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVeinheitenTST"), enumObjectType.CEnmString))
                clsObj.GFVerstdat = CDate(GCON.syFunktionen.CheckDBNull(readerDB("GFVerstdat"), enumObjectType.CEnmDatumTime))
                clsObj.GFVloek = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVloek"), enumObjectType.CEnmString))
                clsObj.GFVaeda = CDate(GCON.syFunktionen.CheckDBNull(readerDB("GFVaeda"), enumObjectType.CEnmDatumTime))
                clsObj.GFVaeuser = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVaeuser"), enumObjectType.CEnmString))
                clsObj.GFVerda = CDate(GCON.syFunktionen.CheckDBNull(readerDB("GFVerda"), enumObjectType.CEnmDatumTime))
                clsObj.GFVeruser = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVeruser"), enumObjectType.CEnmString))

                clsObj._ADsube = CStr(GCON.syFunktionen.CheckDBNull(readerDB("ADsube"), enumObjectType.CEnmString))
                clsObj._ADemail = CStr(GCON.syFunktionen.CheckDBNull(readerDB("ADemail"), enumObjectType.CEnmString))
                clsObj._ADland = CStr(GCON.syFunktionen.CheckDBNull(readerDB("ADland"), enumObjectType.CEnmString))
                clsObj._ADplz = CStr(GCON.syFunktionen.CheckDBNull(readerDB("ADplz"), enumObjectType.CEnmString))
                clsObj._ADort = CStr(GCON.syFunktionen.CheckDBNull(readerDB("ADort"), enumObjectType.CEnmString))

                ' Same address override rule as in Load_GFALL_VTL_Liste. A change to one copy
                ' needs the same change in the other.
                If GCON.syFunktionen.CheckDBNull(readerDB("ADfadnr"), enumObjectType.CEnmLong) > 0 And GCON.syFunktionen.CheckDBNull(readerDB("ADadtype"), enumObjectType.CEnmString) <> "F" And GCON.syFunktionen.CheckDBNull(readerDB("GFVzuskennz"), enumObjectType.CEnmString) <> "P" Then
                    clsObj._ADland = CStr(GCON.syFunktionen.CheckDBNull(readerDB("AD1land"), enumObjectType.CEnmString))
                    clsObj._ADplz = CStr(GCON.syFunktionen.CheckDBNull(readerDB("AD1plz"), enumObjectType.CEnmString))
                    clsObj._ADort = CStr(GCON.syFunktionen.CheckDBNull(readerDB("AD1ort"), enumObjectType.CEnmString))
                End If

                ' As in the full loader, only type "F" addresses get an empty _ADsubeF.
                If GCON.syFunktionen.CheckDBNull(readerDB("ADadtype"), enumObjectType.CEnmString) <> "F" Then
                    clsObj._ADsubeF = CStr(GCON.syFunktionen.CheckDBNull(readerDB("AD1sube"), enumObjectType.CEnmString))
                Else
                    clsObj._ADsubeF = ""
                End If

                .Add(lngCount, clsObj)

            Loop

            readerDB.Close()

        End With

        Exit Sub
Err_Load:
        If Not readerDB Is Nothing Then readerDB.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_GFALL_VTL_Liste_OL")

    End Sub

    ''' <summary>
    ''' Minimal loader that reads ten GFALL_VTL columns with no joins. It honours nAlle for copies
    ''' but has no confidentiality check. Fields not selected, such as GFVkvertragsnr, the dates and
    ''' all address fields, keep the object's defaults, and gSQLlimit needs a trailing space as in
    ''' the _OL loader.
    ''' </summary>
    Public Sub Load_GFALL_VTL_Liste_kurz(ByVal gSQLlimit As String, ByVal gSQLwhere As String, ByVal nAlle As Boolean)

        Dim clsObj As GFALL_VTL
        Dim cmdDB As System.Data.OleDb.OleDbCommand
        Dim readerDB As System.Data.OleDb.OleDbDataReader
        Dim gSQLstring As String
        Dim lngCount As Long

        With lstGFALL_VTL
            ' No empty-condition guard follows, so an empty gSQLwhere queries the whole GFALL_VTL
            ' table.
            .Clear()

            On Error GoTo Err_Load

            ' Reading a column not listed in this SELECT would raise an error and end in Err_Load.
            ' Any field added to the loop below must also be added here.
            gSQLstring = "SELECT " & gSQLlimit & "GFVgfnummer, GFVadnr, GFVprojektnr, GFVeinheitennr, GFVsort, GFVkopie, GFVnomail, GFVaeuser, GFVprojektnrTST, GFVeinheitenTST FROM GFALL_VTL  " & gSQLwhere

            cmdDB = New System.Data.OleDb.OleDbCommand(gSQLstring, gCnn)

            readerDB = cmdDB.ExecuteReader

            Do While readerDB.Read
                ' Same copy filter as the full loader; filtered rows do not use up a key.
                If nAlle = True Or GCON.syFunktionen.CheckDBNull(readerDB("GFVkopie"), enumObjectType.CEnmBoolean) = False Then
                    lngCount += 1
                    clsObj = New GFALL_VTL
                    clsObj.GFVgfnummer = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVgfnummer"), enumObjectType.CEnmLong))
                    clsObj.GFVadnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVadnr"), enumObjectType.CEnmLong))
                    clsObj.GFVprojektnr = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVprojektnr"), enumObjectType.CEnmLong))
                    clsObj.GFVeinheitennr = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVeinheitennr"), enumObjectType.CEnmString))
                    clsObj.GFVsort = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVsort"), enumObjectType.CEnmString))
                    clsObj.GFVkopie = CInt(GCON.syFunktionen.CheckDBNull(readerDB("GFVkopie"), enumObjectType.CEnmBoolean))
                    clsObj.GFVnomail = CInt(GCON.syFunktionen.CheckDBNull(readerDB("GFVnomail"), enumObjectType.CEnmBoolean))
                    clsObj.GFVaeuser = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVaeuser"), enumObjectType.CEnmString))
                    clsObj.GFVprojektnrTST = CLng(GCON.syFunktionen.CheckDBNull(readerDB("GFVprojektnrTST"), enumObjectType.CEnmLong))
                    clsObj.GFVeinheitenTST = CStr(GCON.syFunktionen.CheckDBNull(readerDB("GFVeinheitenTST"), enumObjectType.CEnmString))

                    .Add(lngCount, clsObj)

                End If

            Loop

            readerDB.Close()

        End With

        Exit Sub
Err_Load:
        If Not readerDB Is Nothing Then readerDB.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_GFALL_VTL_kurz")

    End Sub

    ''' <summary>
    ''' Looks up by SortedList key, and the loaders use the 1-based load position as the key. The
    ''' argument is matched against that position; no field of the stored objects is compared. A
    ''' missing key makes Item return Nothing, and the Catch turns any exception from the lookup
    ''' into Nothing as well.
    ''' </summary>
    Public Function Get_GFALL_VTL(ByVal mGFVgfnummer As Long) As GFALL_VTL

        Try
            Return CType(lstGFALL_VTL.Item(mGFVgfnummer), GFALL_VTL)
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Empties the list without querying. The loaders already clear it themselves, so this is
    ''' needed only to drop results explicitly.
    ''' </summary>
    Public Function Clear()
        lstGFALL_VTL.Clear()
    End Function
    ''' <summary>
    ''' Returns the number of entries from the last load. The setter ignores its value, so the count
    ''' changes only through loading or Clear.
    ''' </summary>
    Public Property Count_GFALL_VTL() As Long
        Get
            Count_GFALL_VTL = lstGFALL_VTL.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
