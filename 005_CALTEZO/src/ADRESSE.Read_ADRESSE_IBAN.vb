' Looks up one address record by its IBAN in the shared OleDb connection and returns it as a
' filled ADRESSE object. The stored IBAN is compared with its spaces removed, and rows whose
' deletion flag ADloek is '*' are skipped. Each column of the first matching row is copied into a
' fresh ADRESSE through syFunktionen.CheckDBNull. The method returns Nothing when no row matches.
' It also returns Nothing after any runtime error, which it reports in a message box.
Imports GCON

Partial Public Class ADRESSE
    ''' <summary>
    ''' The caller gets either a populated instance or Nothing, and must check for Nothing before
    ''' using the result.
    ''' </summary>
    Public Function Read_ADRESSE_IBAN(ByVal nADbankiban As String) As ADRESSE
        Dim cmd As OleDb.OleDbCommand
        Dim reader As OleDb.OleDbDataReader = Nothing
        Dim sqlstr As String
        ' This local shares the class name and shadows it inside the method; it is filled from the
        ' row or set to Nothing.
        Dim ADRESSE As ADRESSE = New ADRESSE
        ' Any runtime error from here on jumps to ErrExit, including a closed connection, a
        ' missing column or a failed conversion, so such failures surface as a message box rather
        ' than an exception.
        On Error GoTo ErrExit
        ' REPLACE strips spaces only from the stored value, not from the parameter. A stored "AT12
        ' 3456" matches the argument "AT123456", but the argument "AT12 3456" matches nothing, so
        ' callers must pass the IBAN without spaces. Under SQL null logic, a row whose ADloek is
        ' NULL also fails "<> '*'" and is excluded.
        sqlstr = "SELECT * FROM ADRESSE WHERE REPLACE(ADbankiban,' ','') = ? and ADloek <> '*'"
        ' The command runs on the shared connection syKonstanten.gCnn, which must already be open
        ' when this method is called.
        cmd = New OleDb.OleDbCommand(sqlstr, syKonstanten.gCnn)
        ' OleDb binds parameters by position to the "?" placeholder, so the name "@iban" is only a
        ' label. A Nothing argument becomes "", which can match only rows whose stored IBAN is
        ' empty or all spaces.
        cmd.Parameters.AddWithValue("@iban", If(nADbankiban, ""))
        reader = cmd.ExecuteReader()
        ' Only one Read is done, so at most the first matching row is used; with no ORDER BY,
        ' which duplicate comes first is not defined.
        reader.Read()
        ' HasRows reports whether the result set contains any row, so checking it after Read still
        ' tells found from not found.
        If reader.HasRows Then
            ' Every property is read by column name, so renaming or dropping a column raises an
            ' error that leads to ErrExit. A new column needs both a property and a line here with
            ' the matching type code.
            ADRESSE.ADadnr = syFunktionen.CheckDBNull(reader.Item("ADadnr"), syKonstanten.enumObjectType.adtype_long)
            ADRESSE.ADadtype = syFunktionen.CheckDBNull(reader.Item("ADadtype"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADanrede = syFunktionen.CheckDBNull(reader.Item("ADanrede"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADbriefa = syFunktionen.CheckDBNull(reader.Item("ADbriefa"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADtitel = syFunktionen.CheckDBNull(reader.Item("ADtitel"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADtitelB = syFunktionen.CheckDBNull(reader.Item("ADtitelB"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADznf1 = syFunktionen.CheckDBNull(reader.Item("ADznf1"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADvnf2 = syFunktionen.CheckDBNull(reader.Item("ADvnf2"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADsube = syFunktionen.CheckDBNull(reader.Item("ADsube"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADstrasse = syFunktionen.CheckDBNull(reader.Item("ADstrasse"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADstrobjekt = syFunktionen.CheckDBNull(reader.Item("ADstrobjekt"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADland = syFunktionen.CheckDBNull(reader.Item("ADland"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADplz = syFunktionen.CheckDBNull(reader.Item("ADplz"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADort = syFunktionen.CheckDBNull(reader.Item("ADort"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADzuskennz = syFunktionen.CheckDBNull(reader.Item("ADzuskennz"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADnomail = syFunktionen.CheckDBNull(reader.Item("ADnomail"), syKonstanten.enumObjectType.adtype_int)
            ADRESSE.ADledname = syFunktionen.CheckDBNull(reader.Item("ADledname"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADberuf = syFunktionen.CheckDBNull(reader.Item("ADberuf"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADtelp = syFunktionen.CheckDBNull(reader.Item("ADtelp"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADfaxp = syFunktionen.CheckDBNull(reader.Item("ADfaxp"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADtelf = syFunktionen.CheckDBNull(reader.Item("ADtelf"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADfaxf = syFunktionen.CheckDBNull(reader.Item("ADfaxf"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADsipnr = syFunktionen.CheckDBNull(reader.Item("ADsipnr"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADmobil1 = syFunktionen.CheckDBNull(reader.Item("ADmobil1"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADmobil2 = syFunktionen.CheckDBNull(reader.Item("ADmobil2"), syKonstanten.enumObjectType.adtype_string)
            ' Date columns use the date type code, like ADaeda and ADerda below, and the
            ' whole-number columns ADadnr, ADfadnr and ADfoto use the long code.
            ADRESSE.ADgebdatum = syFunktionen.CheckDBNull(reader.Item("ADgebdatum"), syKonstanten.enumObjectType.adtype_date)
            ADRESSE.ADfamstand = syFunktionen.CheckDBNull(reader.Item("ADfamstand"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADstaatsb = syFunktionen.CheckDBNull(reader.Item("ADstaatsb"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADemail = syFunktionen.CheckDBNull(reader.Item("ADemail"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADinternet = syFunktionen.CheckDBNull(reader.Item("ADinternet"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADfadnr = syFunktionen.CheckDBNull(reader.Item("ADfadnr"), syKonstanten.enumObjectType.adtype_long)
            ADRESSE.ADbemerkung = syFunktionen.CheckDBNull(reader.Item("ADbemerkung"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADfoto = syFunktionen.CheckDBNull(reader.Item("ADfoto"), syKonstanten.enumObjectType.adtype_long)
            ADRESSE.ADbankblz = syFunktionen.CheckDBNull(reader.Item("ADbankblz"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADbank = syFunktionen.CheckDBNull(reader.Item("ADbank"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADbankbic = syFunktionen.CheckDBNull(reader.Item("ADbankbic"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADbankkonto = syFunktionen.CheckDBNull(reader.Item("ADbankkonto"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADbankiban = syFunktionen.CheckDBNull(reader.Item("ADbankiban"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADfinummer = syFunktionen.CheckDBNull(reader.Item("ADfinummer"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADuid = syFunktionen.CheckDBNull(reader.Item("ADuid"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADquelle = syFunktionen.CheckDBNull(reader.Item("ADquelle"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADfunktion = syFunktionen.CheckDBNull(reader.Item("ADfunktion"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADxid = syFunktionen.CheckDBNull(reader.Item("ADxid"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADxname = syFunktionen.CheckDBNull(reader.Item("ADxname"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADolkentryid = syFunktionen.CheckDBNull(reader.Item("ADolkentryid"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADzustaendig = syFunktionen.CheckDBNull(reader.Item("ADzustaendig"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADdoklink = syFunktionen.CheckDBNull(reader.Item("ADdoklink"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADkonto = syFunktionen.CheckDBNull(reader.Item("ADkonto"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADkontoDeb = syFunktionen.CheckDBNull(reader.Item("ADkontoDeb"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADdgnr = syFunktionen.CheckDBNull(reader.Item("ADdgnr"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADrevCharge = syFunktionen.CheckDBNull(reader.Item("ADrevCharge"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADgebort = syFunktionen.CheckDBNull(reader.Item("ADgebort"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADsvnr = syFunktionen.CheckDBNull(reader.Item("ADsvnr"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADsprache = syFunktionen.CheckDBNull(reader.Item("ADsprache"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADdsgvo = syFunktionen.CheckDBNull(reader.Item("ADdsgvo"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADloek = syFunktionen.CheckDBNull(reader.Item("ADloek"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADaeda = syFunktionen.CheckDBNull(reader.Item("ADaeda"), syKonstanten.enumObjectType.adtype_date)
            ADRESSE.ADaeuser = syFunktionen.CheckDBNull(reader.Item("ADaeuser"), syKonstanten.enumObjectType.adtype_string)
            ADRESSE.ADerda = syFunktionen.CheckDBNull(reader.Item("ADerda"), syKonstanten.enumObjectType.adtype_date)
            ADRESSE.ADeruser = syFunktionen.CheckDBNull(reader.Item("ADeruser"), syKonstanten.enumObjectType.adtype_string)
        Else
            ' No matching or non-deleted row: the empty instance is discarded so the caller
            ' receives Nothing.
            ADRESSE = Nothing
        End If
        ' The reader is closed on the normal path before returning, so the shared connection can
        ' run its next command.
        reader.Close()

        ' The explicit Return keeps the normal path from falling through into the error handler
        ' below.
        Return ADRESSE

ErrExit:
        ' The reader is still Nothing if the error happened before ExecuteReader, hence the null
        ' check before closing it.
        If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
        ' The message box shows the error number and description and waits until the user closes
        ' it.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ADRESSE_iban")
        ' An error yields the same Nothing as a missing row, so callers cannot tell the two cases
        ' apart from the return value.
        Return Nothing

    End Function

End Class
