' Looks up one address row by its ADkonto value, skipping rows whose ADloek is '*', and copies
' every column into a new ADRESSE object, passing each value through CheckDBNull. The query runs
' on the shared connection gCnn, which must already be open. Only the first matching row is read.
' Callers get Nothing both when no row matches and when any runtime error occurs, in which case a
' message box shows the error number and text first.
Imports GCON.syFunktionen
Imports GCON.syKonstanten


Partial Public Class ADRESSE

    ''' <summary>
    ''' A row whose ADloek is NULL also fails the &lt;&gt; '*' comparison under SQL null rules, so
    ''' it is skipped as well.
    ''' </summary>
    Public Function Read_ADRESSE_KRED(nADkonto As String) As ADRESSE
        Dim r As New ADRESSE
        Dim cmd As OleDb.OleDbCommand
        Dim Rdr As OleDb.OleDbDataReader = Nothing
        Dim dbStatement As String
        ' Any failure, such as a closed connection or a missing column name, jumps to debugNow
        ' instead of propagating to the caller.
        On Error GoTo debugNow
        dbStatement = "SELECT * FROM ADRESSE WHERE ADkonto = ? and ADloek <> '*'"

        cmd = New OleDb.OleDbCommand(dbStatement, gCnn)
        ' OleDb binds ? placeholders by position, so the parameter name is not used for matching.
        ' A Nothing argument is sent as an empty string, so it matches rows whose ADkonto is empty
        ' rather than comparing against DBNull.
        cmd.Parameters.AddWithValue("@ADkonto", If(nADkonto, ""))
        Rdr = cmd.ExecuteReader
        ' The Boolean result of Read is ignored and HasRows decides the branch. If several rows
        ' share the account, only the first one the provider returns is copied.
        Rdr.Read()

        If Rdr.HasRows Then
            ' Integer, short and date columns pass an enumObjectType hint to CheckDBNull. All
            ' other columns use the call's default form.
            r.ADadnr = CheckDBNull(Rdr.Item("ADadnr"), enumObjectType.IntType)
            r.ADadtype = CheckDBNull(Rdr.Item("ADadtype"))
            r.ADanrede = CheckDBNull(Rdr.Item("ADanrede"))
            r.ADbriefa = CheckDBNull(Rdr.Item("ADbriefa"))
            r.ADtitel = CheckDBNull(Rdr.Item("ADtitel"))
            r.ADtitelB = CheckDBNull(Rdr.Item("ADtitelB"))
            r.ADznf1 = CheckDBNull(Rdr.Item("ADznf1"))
            r.ADvnf2 = CheckDBNull(Rdr.Item("ADvnf2"))
            r.ADsube = CheckDBNull(Rdr.Item("ADsube"))
            r.ADstrasse = CheckDBNull(Rdr.Item("ADstrasse"))
            r.ADstrobjekt = CheckDBNull(Rdr.Item("ADstrobjekt"))
            r.ADland = CheckDBNull(Rdr.Item("ADland"))
            r.ADplz = CheckDBNull(Rdr.Item("ADplz"))
            r.ADort = CheckDBNull(Rdr.Item("ADort"))
            r.ADzuskennz = CheckDBNull(Rdr.Item("ADzuskennz"))
            r.ADnomail = CheckDBNull(Rdr.Item("ADnomail"), enumObjectType.ShortType)
            r.ADledname = CheckDBNull(Rdr.Item("ADledname"))
            r.ADberuf = CheckDBNull(Rdr.Item("ADberuf"))
            r.ADtelp = CheckDBNull(Rdr.Item("ADtelp"))
            r.ADfaxp = CheckDBNull(Rdr.Item("ADfaxp"))
            r.ADtelf = CheckDBNull(Rdr.Item("ADtelf"))
            r.ADfaxf = CheckDBNull(Rdr.Item("ADfaxf"))
            r.ADsipnr = CheckDBNull(Rdr.Item("ADsipnr"))
            r.ADmobil1 = CheckDBNull(Rdr.Item("ADmobil1"))
            r.ADmobil2 = CheckDBNull(Rdr.Item("ADmobil2"))
            r.ADgebdatum = CheckDBNull(Rdr.Item("ADgebdatum"), enumObjectType.DtType)
            r.ADfamstand = CheckDBNull(Rdr.Item("ADfamstand"))
            r.ADstaatsb = CheckDBNull(Rdr.Item("ADstaatsb"))
            r.ADemail = CheckDBNull(Rdr.Item("ADemail"))
            r.ADinternet = CheckDBNull(Rdr.Item("ADinternet"))
            r.ADfadnr = CheckDBNull(Rdr.Item("ADfadnr"), enumObjectType.IntType)
            r.ADbemerkung = CheckDBNull(Rdr.Item("ADbemerkung"))
            r.ADfoto = CheckDBNull(Rdr.Item("ADfoto"), enumObjectType.IntType)
            r.ADbankblz = CheckDBNull(Rdr.Item("ADbankblz"))
            r.ADbank = CheckDBNull(Rdr.Item("ADbank"))
            r.ADbankbic = CheckDBNull(Rdr.Item("ADbankbic"))
            r.ADbankkonto = CheckDBNull(Rdr.Item("ADbankkonto"))
            r.ADbankiban = CheckDBNull(Rdr.Item("ADbankiban"))
            r.ADfinummer = CheckDBNull(Rdr.Item("ADfinummer"))
            r.ADuid = CheckDBNull(Rdr.Item("ADuid"))
            r.ADquelle = CheckDBNull(Rdr.Item("ADquelle"))
            r.ADfunktion = CheckDBNull(Rdr.Item("ADfunktion"))
            r.ADxid = CheckDBNull(Rdr.Item("ADxid"))
            r.ADxname = CheckDBNull(Rdr.Item("ADxname"))
            r.ADolkentryid = CheckDBNull(Rdr.Item("ADolkentryid"))
            r.ADzustaendig = CheckDBNull(Rdr.Item("ADzustaendig"))
            r.ADdoklink = CheckDBNull(Rdr.Item("ADdoklink"))
            r.ADkonto = CheckDBNull(Rdr.Item("ADkonto"))
            r.ADkontoDeb = CheckDBNull(Rdr.Item("ADkontoDeb"))
            r.ADdgnr = CheckDBNull(Rdr.Item("ADdgnr"))
            r.ADrevCharge = CheckDBNull(Rdr.Item("ADrevCharge"))
            r.ADgebort = CheckDBNull(Rdr.Item("ADgebort"))
            r.ADsvnr = CheckDBNull(Rdr.Item("ADsvnr"))
            r.ADsprache = CheckDBNull(Rdr.Item("ADsprache"))
            r.ADdsgvo = CheckDBNull(Rdr.Item("ADdsgvo"))
            r.ADloek = CheckDBNull(Rdr.Item("ADloek"))
            r.ADaeda = CheckDBNull(Rdr.Item("ADaeda"), enumObjectType.DtType)
            r.ADaeuser = CheckDBNull(Rdr.Item("ADaeuser"))
            r.ADerda = CheckDBNull(Rdr.Item("ADerda"), enumObjectType.DtType)
            r.ADeruser = CheckDBNull(Rdr.Item("ADeruser"))
        Else
            ' The empty object created at the start is discarded, so "not found" is reported as
            ' Nothing.
            r = Nothing
        End If
        ' The reader is closed on both the found and the not-found path before returning.
        Rdr.Close()
        Return r
debugNow:


        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Read_ADRESSE_kred")
        ' Rdr is still Nothing if the error occurred before ExecuteReader, so the check prevents a
        ' second error inside the handler.
        If Rdr IsNot Nothing AndAlso Not Rdr.IsClosed Then Rdr.Close()
        Return Nothing
    End Function

End Class
