' Loads the single ER row identified by the two key values into a new ER object and hands it back,
' leaving the instance it is called on untouched. The query runs on the shared connection gCnn,
' which must already be open. Each column goes through CheckDBNull with a type tag before it is
' assigned to the matching property. The caller gets a filled object, or Nothing when no row
' matches or any step raises an error; errors are also reported to the user in a message box.
Imports GCON

Partial Public Class ER

    Public Function Read_ER(nERwvnr As Long, nERposnr As Long) As ER

        Dim cmd As OleDb.OleDbCommand
        Dim dtr As OleDb.OleDbDataReader
        Dim syStr As String

        ' The function's return variable is given a fresh object first so the assignments below
        ' have something to fill. On the no-row path and the error path it is replaced by Nothing.
        Read_ER = New ER

        ' From here on, any runtime error jumps to errExit. This includes a closed connection, a
        ' column name the table lacks, or a failing conversion in CheckDBNull.
        On Error GoTo errExit

        ' The key values are inserted as text with CStr, which for a Long gives plain digits. For
        ' example, 4711 and 3 produce "... WHERE ERwvnr = 4711 AND ERposnr = 3", and a negative
        ' value keeps its minus sign.
        syStr = "SELECT * FROM ER WHERE ERwvnr = " & CStr(nERwvnr) & " AND ERposnr = " & CStr(nERposnr)

        cmd = New OleDb.OleDbCommand(syStr, gCnn)
        ' ExecuteReader needs gCnn to be open. Otherwise it raises an error before dtr is
        ' assigned, and dtr stays Nothing for the check in the handler.
        dtr = cmd.ExecuteReader
        ' Read moves to the first row and its Boolean result is not used; the HasRows test below
        ' decides instead. If the key pair matched several rows, only the first is taken.
        dtr.Read()

        ' HasRows is True when the result set contains any row, so this branch fills the object
        ' from the row positioned by the Read call above.
        If dtr.HasRows Then
            ' Each column is looked up by name. A name missing from the table raises an error, and
            ' the partly filled object is then discarded in errExit. When adding a column, keep
            ' the type tag consistent with the property it is assigned to.
            Read_ER.ERwvnr = CheckDBNull(dtr("ERwvnr"), enumObjectType.VTlong)
            Read_ER.ERposnr = CheckDBNull(dtr("ERposnr"), enumObjectType.VTlong)
            Read_ER.ERprojektnr = CheckDBNull(dtr("ERprojektnr"), enumObjectType.VTlong)
            Read_ER.ERbaulos = CheckDBNull(dtr("ERbaulos"), enumObjectType.VTstring)
            Read_ER.ERgewgruppe = CheckDBNull(dtr("ERgewgruppe"), enumObjectType.VTstring)
            Read_ER.ERgewerknr = CheckDBNull(dtr("ERgewerknr"), enumObjectType.VTstring)
            Read_ER.ERprojektlfd = CheckDBNull(dtr("ERprojektlfd"), enumObjectType.VTlong)
            Read_ER.ERadnr = CheckDBNull(dtr("ERadnr"), enumObjectType.VTlong)
            Read_ER.ERrechnungsart = CheckDBNull(dtr("ERrechnungsart"), enumObjectType.VTstring)
            Read_ER.EReavorlagennr = CheckDBNull(dtr("EReavorlagennr"), enumObjectType.VTstring)
            Read_ER.ERerechnungsnr = CheckDBNull(dtr("ERerechnungsnr"), enumObjectType.VTstring)
            Read_ER.ERdatum = CheckDBNull(dtr("ERdatum"), enumObjectType.VTdate)
            Read_ER.ERnetto = CheckDBNull(dtr("ERnetto"), enumObjectType.VTdecimal)
            Read_ER.ERustproz = CheckDBNull(dtr("ERustproz"), enumObjectType.VTdecimal)
            Read_ER.ERust = CheckDBNull(dtr("ERust"), enumObjectType.VTdecimal)
            Read_ER.ERbrutto = CheckDBNull(dtr("ERbrutto"), enumObjectType.VTdecimal)
            Read_ER.ERskontotage1 = CheckDBNull(dtr("ERskontotage1"), enumObjectType.VTlong)
            Read_ER.ERskonto1 = CheckDBNull(dtr("ERskonto1"), enumObjectType.VTdecimal)
            Read_ER.ERskontotage2 = CheckDBNull(dtr("ERskontotage2"), enumObjectType.VTlong)
            Read_ER.ERskonto2 = CheckDBNull(dtr("ERskonto2"), enumObjectType.VTdecimal)
            Read_ER.ERzahlziel = CheckDBNull(dtr("ERzahlziel"), enumObjectType.VTlong)
            Read_ER.ERfaellig = CheckDBNull(dtr("ERfaellig"), enumObjectType.VTdate)
            Read_ER.ERfaellig2 = CheckDBNull(dtr("ERfaellig2"), enumObjectType.VTdate)
            Read_ER.ERnetto2 = CheckDBNull(dtr("ERnetto2"), enumObjectType.VTdecimal)
            Read_ER.ERust2 = CheckDBNull(dtr("ERust2"), enumObjectType.VTdecimal)
            Read_ER.ERbrutto2 = CheckDBNull(dtr("ERbrutto2"), enumObjectType.VTdecimal)
            Read_ER.ERfbUser2 = CheckDBNull(dtr("ERfbUser2"), enumObjectType.VTstring)
            Read_ER.ERfbDatum2 = CheckDBNull(dtr("ERfbDatum2"), enumObjectType.VTdate)
            Read_ER.ERgeprueft = CheckDBNull(dtr("ERgeprueft"), enumObjectType.VTstring)
            Read_ER.ERgeprueftam = CheckDBNull(dtr("ERgeprueftam"), enumObjectType.VTdate)
            Read_ER.ERrueckbehalt = CheckDBNull(dtr("ERrueckbehalt"), enumObjectType.VTdecimal)
            Read_ER.ERverrechnbetr = CheckDBNull(dtr("ERverrechnbetr"), enumObjectType.VTdecimal)
            Read_ER.ERverrechnwv = CheckDBNull(dtr("ERverrechnwv"), enumObjectType.VTlong)
            Read_ER.ERverrechnad = CheckDBNull(dtr("ERverrechnad"), enumObjectType.VTlong)
            Read_ER.ERverrechnBem = CheckDBNull(dtr("ERverrechnBem"), enumObjectType.VTstring)
            Read_ER.ERnetto3 = CheckDBNull(dtr("ERnetto3"), enumObjectType.VTdecimal)
            Read_ER.ERust3 = CheckDBNull(dtr("ERust3"), enumObjectType.VTdecimal)
            Read_ER.ERbrutto3 = CheckDBNull(dtr("ERbrutto3"), enumObjectType.VTdecimal)
            Read_ER.ERnetto4 = CheckDBNull(dtr("ERnetto4"), enumObjectType.VTdecimal)
            Read_ER.ERust4 = CheckDBNull(dtr("ERust4"), enumObjectType.VTdecimal)
            Read_ER.ERbrutto4 = CheckDBNull(dtr("ERbrutto4"), enumObjectType.VTdecimal)
            Read_ER.ERnetto5 = CheckDBNull(dtr("ERnetto5"), enumObjectType.VTdecimal)
            Read_ER.ERust5 = CheckDBNull(dtr("ERust5"), enumObjectType.VTdecimal)
            Read_ER.ERbrutto5 = CheckDBNull(dtr("ERbrutto5"), enumObjectType.VTdecimal)
            Read_ER.ERnetto6 = CheckDBNull(dtr("ERnetto6"), enumObjectType.VTdecimal)
            Read_ER.ERust6 = CheckDBNull(dtr("ERust6"), enumObjectType.VTdecimal)
            Read_ER.ERbrutto6 = CheckDBNull(dtr("ERbrutto6"), enumObjectType.VTdecimal)
            Read_ER.ERnetto7 = CheckDBNull(dtr("ERnetto7"), enumObjectType.VTdecimal)
            Read_ER.ERust7 = CheckDBNull(dtr("ERust7"), enumObjectType.VTdecimal)
            Read_ER.ERbrutto7 = CheckDBNull(dtr("ERbrutto7"), enumObjectType.VTdecimal)
            Read_ER.ERzahlbetrag = CheckDBNull(dtr("ERzahlbetrag"), enumObjectType.VTdecimal)
            Read_ER.ERdatbezahlt = CheckDBNull(dtr("ERdatbezahlt"), enumObjectType.VTdate)
            Read_ER.ERbemerkung = CheckDBNull(dtr("ERbemerkung"), enumObjectType.VTstring)
            Read_ER.ERgfnummer = CheckDBNull(dtr("ERgfnummer"), enumObjectType.VTlong)
            Read_ER.ERgfnrpos = CheckDBNull(dtr("ERgfnrpos"), enumObjectType.VTlong)
            Read_ER.ERstoreid = CheckDBNull(dtr("ERstoreid"), enumObjectType.VTlong)
            Read_ER.ERgfnummer2 = CheckDBNull(dtr("ERgfnummer2"), enumObjectType.VTlong)
            Read_ER.ERgfnrpos2 = CheckDBNull(dtr("ERgfnrpos2"), enumObjectType.VTlong)
            Read_ER.ERstoreid2 = CheckDBNull(dtr("ERstoreid2"), enumObjectType.VTlong)
            Read_ER.ERstatus = CheckDBNull(dtr("ERstatus"), enumObjectType.VTstring)
            Read_ER.EReindat = CheckDBNull(dtr("EReindat"), enumObjectType.VTdate)
            Read_ER.ERbuchmon = CheckDBNull(dtr("ERbuchmon"), enumObjectType.VTdate)
            Read_ER.ERfreidat = CheckDBNull(dtr("ERfreidat"), enumObjectType.VTdate)
            Read_ER.ERfreivon = CheckDBNull(dtr("ERfreivon"), enumObjectType.VTstring)
            Read_ER.ERdgnrchk = CheckDBNull(dtr("ERdgnrchk"), enumObjectType.VTstring)
            Read_ER.ERwcode = CheckDBNull(dtr("ERwcode"), enumObjectType.VTstring)
            Read_ER.ERwkurs = CheckDBNull(dtr("ERwkurs"), enumObjectType.VTdecimal)
            Read_ER.ERprfrist = CheckDBNull(dtr("ERprfrist"), enumObjectType.VTlong)
            Read_ER.ERebStatus = CheckDBNull(dtr("ERebStatus"), enumObjectType.VTstring)
            Read_ER.ERebDatum = CheckDBNull(dtr("ERebDatum"), enumObjectType.VTdate)
            Read_ER.ERfbStatus = CheckDBNull(dtr("ERfbStatus"), enumObjectType.VTstring)
            Read_ER.ERfbDatum = CheckDBNull(dtr("ERfbDatum"), enumObjectType.VTdate)
            Read_ER.ERfbUser = CheckDBNull(dtr("ERfbUser"), enumObjectType.VTstring)
            Read_ER.ERrevCharge = CheckDBNull(dtr("ERrevCharge"), enumObjectType.VTstring)
            Read_ER.ERbuchkz = CheckDBNull(dtr("ERbuchkz"), enumObjectType.VTstring)
            ' VB identifiers are not case sensitive, so Erbezahlt names the same member however it
            ' is declared. This is the only column read with the VTinteger tag.
            Read_ER.Erbezahlt = CheckDBNull(dtr("ERbezahlt"), enumObjectType.VTinteger)
            Read_ER.ERzavis = CheckDBNull(dtr("ERzavis"), enumObjectType.VTstring)
            Read_ER.ER1net = CheckDBNull(dtr("ER1net"), enumObjectType.VTdecimal)
            Read_ER.ER2net = CheckDBNull(dtr("ER2net"), enumObjectType.VTdecimal)
            Read_ER.ER1ust = CheckDBNull(dtr("ER1ust"), enumObjectType.VTdecimal)
            Read_ER.ER2ust = CheckDBNull(dtr("ER2ust"), enumObjectType.VTdecimal)
            ' ERustfikt is the only column read with VTdouble. Every other amount in this list
            ' uses VTdecimal.
            Read_ER.ERustfikt = CheckDBNull(dtr("ERustfikt"), enumObjectType.VTdouble)
            Read_ER.ERnavs = CheckDBNull(dtr("ERnavs"), enumObjectType.VTdecimal)
            Read_ER.ERrrBrutto = CheckDBNull(dtr("ERrrBrutto"), enumObjectType.VTdecimal)
            Read_ER.ERrlNetto = CheckDBNull(dtr("ERrlNetto"), enumObjectType.VTdecimal)
            Read_ER.ERrlUst = CheckDBNull(dtr("ERrlUst"), enumObjectType.VTdecimal)
            Read_ER.ERrlBrutto = CheckDBNull(dtr("ERrlBrutto"), enumObjectType.VTdecimal)
            Read_ER.ERskNetto = CheckDBNull(dtr("ERskNetto"), enumObjectType.VTdecimal)
            Read_ER.ERskUst = CheckDBNull(dtr("ERskUst"), enumObjectType.VTdecimal)
            Read_ER.ERskBrutto = CheckDBNull(dtr("ERskBrutto"), enumObjectType.VTdecimal)
            Read_ER.ERhrBrutto = CheckDBNull(dtr("ERhrBrutto"), enumObjectType.VTdecimal)
            Read_ER.ERarknr = CheckDBNull(dtr("ERarknr"), enumObjectType.VTlong)
            Read_ER.ERloek = CheckDBNull(dtr("ERloek"), enumObjectType.VTstring)
            Read_ER.ERaeda = CheckDBNull(dtr("ERaeda"), enumObjectType.VTdate)
            Read_ER.ERaeuser = CheckDBNull(dtr("ERaeuser"), enumObjectType.VTstring)
            Read_ER.ERerda = CheckDBNull(dtr("ERerda"), enumObjectType.VTdate)
            ' This is the last column assignment. A column added to the table is not loaded until
            ' a line for it is added here.
            Read_ER.EReruser = CheckDBNull(dtr("EReruser"), enumObjectType.VTstring)
        Else
            ' When no row matches, the new object is dropped, so callers must test the result for
            ' Nothing before using it.
            Read_ER = Nothing
        End If
        ' The reader is closed on both the found and the not-found path. This frees the connection
        ' for the next command run on gCnn.
        dtr.Close()

        ' Leaves before the label so the normal path does not fall into the error handler.
        Exit Function

errExit:
        ' Shows the error number and description in a critical message box. This blocks until the
        ' user dismisses it, so the caller only learns of the failure through the Nothing result.
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ER")
        ' dtr can be Nothing here if the error came before or during ExecuteReader, and it may
        ' already be closed. The check prevents a second error inside the handler, which would not
        ' be caught by this handler and would reach the caller.
        If dtr IsNot Nothing AndAlso Not dtr.IsClosed Then dtr.Close()
        ' Nothing replaces any partly filled object, so this path never returns a half-read
        ' record.
        Read_ER = Nothing

    End Function

End Class
