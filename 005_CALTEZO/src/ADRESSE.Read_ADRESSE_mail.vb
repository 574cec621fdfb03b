' Looks up one address row by e-mail over the shared OleDb connection gCnn and copies every column
' into a new ADRESSE object, passing each value through CheckDBNull with a type tag for that
' column. Rows flagged as deleted with '*' in ADloek are skipped. The function returns Nothing
' both when no row matches and when any runtime error occurs, and in the error case it first shows
' a message box. Only the first row the reader delivers is used.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Partial Public Class ADRESSE

    ''' <summary>
    ''' Returns a fresh instance rather than filling Me, so the calling object is left unchanged.
    ''' Requires gCnn to be open before the call.
    ''' </summary>
    Public Function Read_ADRESSE_mail(ByVal nADemail As String) As ADRESSE
        ' Any runtime error, including a failure inside ExecuteReader, jumps to the label at the
        ' end. At that point rdr may still be Nothing.
        On Error GoTo Err_Read_ADRESSE
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        Dim sqlSTR As String
        Dim adr As New ADRESSE()

        ' OleDb binds "?" placeholders by position, so the parameter name added below is ignored
        ' and only its order counts. Under standard SQL comparison, a NULL ADloek does not satisfy
        ' <> '*', so rows with a NULL ADloek are not returned either.
        sqlSTR = "SELECT * FROM ADRESSE" & " WHERE ADemail = ? and ADloek <> '*'"
        cmd = New OleDb.OleDbCommand(sqlSTR, gCnn)
        ' A Nothing argument is replaced by an empty string, so the parameter value is never null.
        cmd.Parameters.AddWithValue("@ADemail", If(nADemail, ""))
        rdr = cmd.ExecuteReader

        ' The result of Read is ignored and HasRows decides instead. There is no ORDER BY, so if
        ' several rows share the address, whichever row the provider returns first is taken.
        rdr.Read()
        If rdr.HasRows = True Then
            ' Each column is read by name, so a renamed or missing column raises an error and
            ' sends control to the handler. The type tag tells CheckDBNull which type to convert
            ' the value to: TypLng for numbers, TypDate for dates, TypStr for text.
            adr.ADadnr = CheckDBNull(rdr("ADadnr"), enumObjectType.TypLng)
            adr.ADadtype = CheckDBNull(rdr("ADadtype"), enumObjectType.TypStr)
            adr.ADanrede = CheckDBNull(rdr("ADanrede"), enumObjectType.TypStr)
            adr.ADbriefa = CheckDBNull(rdr("ADbriefa"), enumObjectType.TypStr)
            adr.ADtitel = CheckDBNull(rdr("ADtitel"), enumObjectType.TypStr)
            adr.ADtitelB = CheckDBNull(rdr("ADtitelB"), enumObjectType.TypStr)
            adr.ADznf1 = CheckDBNull(rdr("ADznf1"), enumObjectType.TypStr)
            adr.ADvnf2 = CheckDBNull(rdr("ADvnf2"), enumObjectType.TypStr)
            adr.ADsube = CheckDBNull(rdr("ADsube"), enumObjectType.TypStr)
            adr.ADstrasse = CheckDBNull(rdr("ADstrasse"), enumObjectType.TypStr)
            adr.ADstrobjekt = CheckDBNull(rdr("ADstrobjekt"), enumObjectType.TypStr)
            adr.ADland = CheckDBNull(rdr("ADland"), enumObjectType.TypStr)
            adr.ADplz = CheckDBNull(rdr("ADplz"), enumObjectType.TypStr)
            adr.ADort = CheckDBNull(rdr("ADort"), enumObjectType.TypStr)
            adr.ADzuskennz = CheckDBNull(rdr("ADzuskennz"), enumObjectType.TypStr)
            adr.ADnomail = CheckDBNull(rdr("ADnomail"), enumObjectType.TypInt)
            adr.ADledname = CheckDBNull(rdr("ADledname"), enumObjectType.TypStr)
            adr.ADberuf = CheckDBNull(rdr("ADberuf"), enumObjectType.TypStr)
            adr.ADtelp = CheckDBNull(rdr("ADtelp"), enumObjectType.TypStr)
            adr.ADfaxp = CheckDBNull(rdr("ADfaxp"), enumObjectType.TypStr)
            adr.ADtelf = CheckDBNull(rdr("ADtelf"), enumObjectType.TypStr)
            adr.ADfaxf = CheckDBNull(rdr("ADfaxf"), enumObjectType.TypStr)
            adr.ADsipnr = CheckDBNull(rdr("ADsipnr"), enumObjectType.TypStr)
            adr.ADmobil1 = CheckDBNull(rdr("ADmobil1"), enumObjectType.TypStr)
            adr.ADmobil2 = CheckDBNull(rdr("ADmobil2"), enumObjectType.TypStr)
            adr.ADgebdatum = CheckDBNull(rdr("ADgebdatum"), enumObjectType.TypDate)
            adr.ADfamstand = CheckDBNull(rdr("ADfamstand"), enumObjectType.TypStr)
            adr.ADstaatsb = CheckDBNull(rdr("ADstaatsb"), enumObjectType.TypStr)
            adr.ADemail = CheckDBNull(rdr("ADemail"), enumObjectType.TypStr)
            adr.ADinternet = CheckDBNull(rdr("ADinternet"), enumObjectType.TypStr)
            adr.ADfadnr = CheckDBNull(rdr("ADfadnr"), enumObjectType.TypLng)
            adr.ADbemerkung = CheckDBNull(rdr("ADbemerkung"), enumObjectType.TypStr)
            adr.ADfoto = CheckDBNull(rdr("ADfoto"), enumObjectType.TypLng)
            adr.ADbankblz = CheckDBNull(rdr("ADbankblz"), enumObjectType.TypStr)
            adr.ADbank = CheckDBNull(rdr("ADbank"), enumObjectType.TypStr)
            adr.ADbankbic = CheckDBNull(rdr("ADbankbic"), enumObjectType.TypStr)
            adr.ADbankkonto = CheckDBNull(rdr("ADbankkonto"), enumObjectType.TypStr)
            adr.ADbankiban = CheckDBNull(rdr("ADbankiban"), enumObjectType.TypStr)
            adr.ADfinummer = CheckDBNull(rdr("ADfinummer"), enumObjectType.TypStr)
            adr.ADuid = CheckDBNull(rdr("ADuid"), enumObjectType.TypStr)
            adr.ADquelle = CheckDBNull(rdr("ADquelle"), enumObjectType.TypStr)
            adr.ADfunktion = CheckDBNull(rdr("ADfunktion"), enumObjectType.TypStr)
            adr.ADxid = CheckDBNull(rdr("ADxid"), enumObjectType.TypStr)
            adr.ADxname = CheckDBNull(rdr("ADxname"), enumObjectType.TypStr)
            adr.ADolkentryid = CheckDBNull(rdr("ADolkentryid"), enumObjectType.TypStr)
            adr.ADzustaendig = CheckDBNull(rdr("ADzustaendig"), enumObjectType.TypStr)
            adr.ADdoklink = CheckDBNull(rdr("ADdoklink"), enumObjectType.TypStr)
            adr.ADkonto = CheckDBNull(rdr("ADkonto"), enumObjectType.TypStr)
            adr.ADkontoDeb = CheckDBNull(rdr("ADkontoDeb"), enumObjectType.TypStr)
            adr.ADdgnr = CheckDBNull(rdr("ADdgnr"), enumObjectType.TypStr)
            adr.ADrevCharge = CheckDBNull(rdr("ADrevCharge"), enumObjectType.TypStr)
            adr.ADgebort = CheckDBNull(rdr("ADgebort"), enumObjectType.TypStr)
            adr.ADsvnr = CheckDBNull(rdr("ADsvnr"), enumObjectType.TypStr)
            adr.ADsprache = CheckDBNull(rdr("ADsprache"), enumObjectType.TypStr)
            adr.ADdsgvo = CheckDBNull(rdr("ADdsgvo"), enumObjectType.TypStr)
            adr.ADloek = CheckDBNull(rdr("ADloek"), enumObjectType.TypStr)
            adr.ADaeda = CheckDBNull(rdr("ADaeda"), enumObjectType.TypDate)
            adr.ADaeuser = CheckDBNull(rdr("ADaeuser"), enumObjectType.TypStr)
            adr.ADerda = CheckDBNull(rdr("ADerda"), enumObjectType.TypDate)
            adr.ADeruser = CheckDBNull(rdr("ADeruser"), enumObjectType.TypStr)
        Else
            ' Callers must test for Nothing before using the result.
            adr = Nothing
        End If

        ' The reader is closed on both the found and the not-found path before returning.
        rdr.Close()

        ' Returning here keeps the normal path from falling through into the error handler below.
        Return adr
Err_Read_ADRESSE:
        ' The message box is modal and waits for the user before the function returns.
        MsgBox(Err().Number & " " & Err().Description, vbCritical, "Fehler in Read_ADRESSE_mail")
        ' The guard covers an error raised before rdr was assigned, or after it was already
        ' closed, so the handler does not fail a second time.
        If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
        ' The caller cannot tell an error apart from "no matching address", because both return
        ' Nothing.
        Return Nothing
    End Function


End Class
