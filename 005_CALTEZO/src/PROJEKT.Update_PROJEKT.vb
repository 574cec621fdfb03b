Imports System.Data.OleDb
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Partial Public Class PROJEKT

    ''' <summary>
    ''' Writes every column of one PROJEKT row from mPROJEKT, after checking that the stored row has
    ''' not changed since mPROJEKT was read. It returns True only after both UPDATE statements have
    ''' run and the transaction is committed. It returns False when the change-stamp check fails,
    ''' when OleCommand reports a failure, or when a runtime error reaches Err_Renamed; only the
    ''' last case shows a message from this method.
    ''' </summary>
    Public Function Update_PROJEKT(ByVal mPROJEKT As CALTEZO.PROJEKT) As Boolean
        ' A fresh instance is made only so that Read_PROJEKT can be called on it. It is replaced
        ' by that call's result right after, so nothing set on it here survives.
        Dim xPROJEKT As New CALTEZO.PROJEKT
        ' Holds the SQL text of the first statement and then of the second one.
        Dim tmSQL As String
        ' Points first at one OleDbCommand and then at a second one for the second statement; both
        ' must carry tmTrans.
        Dim tmCommand As OleDbCommand
        ' Starting at Nothing lets Err_Renamed tell whether BeginTransaction was reached. An error
        ' before that point, such as in Read_PROJEKT or while building the SQL, has nothing to
        ' roll back.
        Dim tmTrans As OleDbTransaction = Nothing

        ' From here on, any runtime error jumps to Err_Renamed, including one raised inside a
        ' called helper and not handled there. An error raised inside Err_Renamed itself is not
        ' caught again and passes to the caller.
        On Error GoTo Err_Renamed

        ' Reads the stored row by the same project number that both UPDATE statements use in their
        ' WHERE clause. If this read gives back Nothing, the next line raises an error that ends
        ' in Err_Renamed.
        xPROJEKT = xPROJEKT.Read_PROJEKT(mPROJEKT.PJprojektnr)

        ' Compares the stored change stamp with the PJaeda the caller holds. The stored stamp is
        ' the private field mPJaeda of the fresh copy, reachable here because both objects are
        ' PROJEKT. On False the function leaves before any transaction exists and returns False,
        ' with no message from this method.
        If CheckAEDA(xPROJEKT.mPJaeda, mPROJEKT.PJaeda) = False Then Exit Function

        '  falls leeres Textfeld :
        If mPROJEKT.PJloek <> "*" Then mPROJEKT.PJloek = " "

        ' PJloek is now either "*" or a single blank: "x", "" and Nothing all become " ", since VB
        ' compares Nothing as an empty string. That change is made on the caller's own object,
        ' since PROJEKT is a class. Replace_Az runs before the SQL text is built, so any change it
        ' makes to mPROJEKT is what the statements write.
        Replace_Az(mPROJEKT)

'   ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
'       SQL - Statement
'   ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        tmSQL = "UPDATE PROJEKT set PJprojektnr = " & gAZ & CStr(mPROJEKT.PJprojektnr) & gAZ &
                ", PJname = " & gAZ & mPROJEKT.PJname & gAZ &
                ", PJbereich = " & gAZ & mPROJEKT.PJbereich & gAZ &
                ", PJprojektstatus = " & gAZ & mPROJEKT.PJprojektstatus & gAZ &
                ", PJprojektart = " & gAZ & mPROJEKT.PJprojektart & gAZ &
                ", PJkurzzeichen = " & gAZ & mPROJEKT.PJkurzzeichen & gAZ &
                ", PJort = " & gAZ & mPROJEKT.PJort & gAZ &
                ", PJplz = " & gAZ & mPROJEKT.PJplz & gAZ &
                ", PJstrasse = " & gAZ & mPROJEKT.PJstrasse & gAZ &
                ", PJlage = " & gAZ & mPROJEKT.PJlage & gAZ &
                ", PJkggemeinde = " & gAZ & mPROJEKT.PJkggemeinde & gAZ &
                ", PJgstnummer = " & gAZ & mPROJEKT.PJgstnummer & gAZ &
                ", PJeinlagezahl = " & gAZ & mPROJEKT.PJeinlagezahl & gAZ &
                ", PJadfinbank = " & gAZ & CStr(mPROJEKT.PJadfinbank) & gAZ &
                ", PJadtreuhaender = " & gAZ & CStr(mPROJEKT.PJadtreuhaender) & gAZ &
                ", PJadversicherung = " & gAZ & CStr(mPROJEKT.PJadversicherung) & gAZ &
                ", PJadbauleiter = " & gAZ & CStr(mPROJEKT.PJadbauleiter) & gAZ &
                ", PJadenergie = " & gAZ & CStr(mPROJEKT.PJadenergie) & gAZ &
                ", PJadgas = " & gAZ & CStr(mPROJEKT.PJadgas) & gAZ &
                ", PJadhausverwaltung = " & gAZ & CStr(mPROJEKT.PJadhausverwaltung) & gAZ &
                ", PJadbauherr = " & gAZ & CStr(mPROJEKT.PJadbauherr) & gAZ &
                ", PJeinheiten = " & gAZ & CStr(mPROJEKT.PJeinheiten) & gAZ &
                ", PJtiefgarage = " & gAZ & CStr(mPROJEKT.PJtiefgarage) & gAZ &
                ", PJabstellplaetze = " & gAZ & CStr(mPROJEKT.PJabstellplaetze) & gAZ &
                ", PJparkplaetze = " & gAZ & CStr(mPROJEKT.PJparkplaetze) & gAZ &
                ", PJbaunutzungsziffer = " & gAZ & StrFld(mPROJEKT.PJbaunutzungsziffer) & gAZ &
                ", PJbaumassezahl = " & gAZ & StrFld(mPROJEKT.PJbaumassezahl) & gAZ &
                ", PJwbf = " & gAZ & StrFld(mPROJEKT.PJwbf) & gAZ &
                ", PJwbfmax = " & gAZ & StrFld(mPROJEKT.PJwbfmax) & gAZ &
                ", PJsteuertyp = " & gAZ & mPROJEKT.PJsteuertyp & gAZ &
                ", PJustproz = " & gAZ & StrFld(mPROJEKT.PJustproz) & gAZ &
                ", PJsollzins = " & gAZ & StrFld(mPROJEKT.PJsollzins) & gAZ &
                ", PJhabenzins = " & gAZ & StrFld(mPROJEKT.PJhabenzins) & gAZ &
                ", PJkvkreg = " & gAZ & StrFld(mPROJEKT.PJkvkreg) & gAZ &
                ", PJbeginndat = " & gAZ & CStr(mPROJEKT.PJbeginndat) & gAZ &
                ", PJbaubeginn = " & gAZ & CStr(mPROJEKT.PJbaubeginn) & gAZ &
                ", PJbauzeit = " & gAZ & CStr(mPROJEKT.PJbauzeit) & gAZ &
                ", PJfertigdat = " & gAZ & CStr(mPROJEKT.PJfertigdat) & gAZ &
                ", PJendedat = " & gAZ & CStr(mPROJEKT.PJendedat) & gAZ &
                ", PJgrundflaeche = " & gAZ & StrFld(mPROJEKT.PJgrundflaeche) & gAZ &
                ", PJgrundflaechenetto = " & gAZ & StrFld(mPROJEKT.PJgrundflaechenetto) & gAZ &
                ", PJbrugeschfl = " & gAZ & StrFld(mPROJEKT.PJbrugeschfl) & gAZ &
                ", PJbrugeschflUG = " & gAZ & StrFld(mPROJEKT.PJbrugeschflUG) & gAZ &
                ", PJkubatur = " & gAZ & StrFld(mPROJEKT.PJkubatur) & gAZ &
                ", PJnutzwerte = " & gAZ & CStr(mPROJEKT.PJnutzwerte) & gAZ &
                ", PJgrundbuchsanteile = " & gAZ & StrFld(mPROJEKT.PJgrundbuchsanteile) & gAZ &
                ", PJnetflwohnen = " & gAZ & StrFld(mPROJEKT.PJnetflwohnen) & gAZ &
                ", PJnetflbuero = " & gAZ & StrFld(mPROJEKT.PJnetflbuero) & gAZ &
                ", PJnetflgeschaeft = " & gAZ & StrFld(mPROJEKT.PJnetflgeschaeft) & gAZ &
                ", PJnetflgesamt = " & gAZ & StrFld(mPROJEKT.PJnetflgesamt) & gAZ &
                ", PJfllagerkeller = " & gAZ & StrFld(mPROJEKT.PJfllagerkeller) & gAZ &
                ", PJfltiefgarage = " & gAZ & StrFld(mPROJEKT.PJfltiefgarage) & gAZ &
                ", PJflallgemeinbereiche = " & gAZ & StrFld(mPROJEKT.PJflallgemeinbereiche) & gAZ &
                ", PJbebauteflaeche = " & gAZ & StrFld(mPROJEKT.PJbebauteflaeche) & gAZ &
                ", PJbefestflaeche = " & gAZ & StrFld(mPROJEKT.PJbefestflaeche) & gAZ &
                ", PJwandfaktor = " & gAZ & StrFld(mPROJEKT.PJwandfaktor) & gAZ &
                ", PJbemerkung = " & gAZ & mPROJEKT.PJbemerkung & gAZ &
                ", PJvvdokument1 = " & gAZ & mPROJEKT.PJvvdokument1 & gAZ &
                ", PJvvdokument2 = " & gAZ & mPROJEKT.PJvvdokument2 & gAZ &
                ", PJwvdokument = " & gAZ & mPROJEKT.PJwvdokument & gAZ &
                ", PJwvdokument2 = " & gAZ & mPROJEKT.PJwvdokument2 & gAZ &
                ", PJzfdokument = " & gAZ & mPROJEKT.PJzfdokument & gAZ &
                ", PJdokRE0 = " & gAZ & mPROJEKT.PJdokRE0 & gAZ &
                ", PJdokRE1 = " & gAZ & mPROJEKT.PJdokRE1 & gAZ &
                ", PJdokRE2 = " & gAZ & mPROJEKT.PJdokRE2 & gAZ &
                ", PJdokRE3 = " & gAZ & mPROJEKT.PJdokRE3 & gAZ &
                ", PJdokRE4 = " & gAZ & mPROJEKT.PJdokRE4 & gAZ &
                ", PJdokRE5 = " & gAZ & mPROJEKT.PJdokRE5 & gAZ &
                ", PJdokRE6 = " & gAZ & mPROJEKT.PJdokRE6 & gAZ &
                ", PJdokRE7 = " & gAZ & mPROJEKT.PJdokRE7 & gAZ &
                ", PJdokRE8 = " & gAZ & mPROJEKT.PJdokRE8 & gAZ &
                ", PJletztrenr = " & gAZ & CStr(mPROJEKT.PJletztrenr) & gAZ &
                ", PJbankkonto = " & gAZ & mPROJEKT.PJbankkonto & gAZ &
                ", PJbankiban = " & gAZ & mPROJEKT.PJbankiban & gAZ &
                ", PJbankblz = " & gAZ & mPROJEKT.PJbankblz & gAZ &
                ", PJbank = " & gAZ & mPROJEKT.PJbank & gAZ &
                ", PJbankbic = " & gAZ & mPROJEKT.PJbankbic & gAZ &
                ", PJbankWortlaut = " & gAZ & mPROJEKT.PJbankWortlaut & gAZ &
                ", PJbankkontoMV = " & gAZ & mPROJEKT.PJbankkontoMV & gAZ &
                ", PJbankibanMV = " & gAZ & mPROJEKT.PJbankibanMV & gAZ &
                ", PJbankMV = " & gAZ & mPROJEKT.PJbankMV & gAZ &
                ", PJbankblzMV = " & gAZ & mPROJEKT.PJbankblzMV & gAZ &
                ", PJbankbicMV = " & gAZ & mPROJEKT.PJbankbicMV & gAZ &
                ", PJbankWortlautMV = " & gAZ & mPROJEKT.PJbankWortlautMV & gAZ &
                ", PJbankkontoTH = " & gAZ & mPROJEKT.PJbankkontoTH & gAZ &
                ", PJbankibanTH = " & gAZ & mPROJEKT.PJbankibanTH & gAZ &
                ", PJbankTH = " & gAZ & mPROJEKT.PJbankTH & gAZ &
                ", PJbankblzTH = " & gAZ & mPROJEKT.PJbankblzTH & gAZ &
                ", PJbankbicTH = " & gAZ & mPROJEKT.PJbankbicTH & gAZ &
                ", PJbankWortlautTH = " & gAZ & mPROJEKT.PJbankWortlautTH & gAZ &
                ", PJfotodir = " & gAZ & mPROJEKT.PJfotodir & gAZ &
                ", PJprojektnrDok = " & gAZ & CStr(mPROJEKT.PJprojektnrDok) & gAZ &
                ", PJgrundkosten = " & gAZ & StrFld(mPROJEKT.PJgrundkosten) & gAZ &
                ", PJweb = " & CStr(mPROJEKT.PJweb) &
                ", PJmandant = " & gAZ & mPROJEKT.PJmandant & gAZ &
                ", PJlaufzeitHb = " & gAZ & CStr(mPROJEKT.PJlaufzeitHb) & gAZ &
                ", PJwcd = " & gAZ & mPROJEKT.PJwcd & gAZ &
                ", PJland = " & gAZ & mPROJEKT.PJland & gAZ &
                ", PJland2 = " & gAZ & mPROJEKT.PJland2 & gAZ &
                ", PJvorkalk = " & gAZ & CStr(mPROJEKT.PJvorkalk) & gAZ &
                ", PJstamm = " & gAZ & CStr(mPROJEKT.PJstamm) & gAZ &
                ", PJrohbau = " & gAZ & CStr(mPROJEKT.PJrohbau) & gAZ &
                ", PJfenster= " & gAZ & CStr(mPROJEKT.PJfenster) & gAZ &
                ", PJinstall= " & gAZ & CStr(mPROJEKT.PJinstall) & gAZ &
                ", PJdach = " & gAZ & CStr(mPROJEKT.PJdach) & gAZ &
                ", PJfliesen = " & gAZ & CStr(mPROJEKT.PJfliesen) & gAZ &
                ", PJuserfibu = " & gAZ & mPROJEKT.PJuserfibu & gAZ &
                ", PJuserfibu2 = " & gAZ & mPROJEKT.PJuserfibu2 & gAZ &
                ", PJuserZF = " & gAZ & mPROJEKT.PJuserZF & gAZ &
                ", PJuserZF2 = " & gAZ & mPROJEKT.PJuserZF2 & gAZ &
                ", PJsachb = " & gAZ & mPROJEKT.PJsachb & gAZ &
                ", PJuserMNG = " & gAZ & mPROJEKT.PJuserMNG & gAZ &
                ", PJmailref = " & gAZ & mPROJEKT.PJmailref & gAZ &
                ", PJvbkEN = " & gAZ & mPROJEKT.PJvbkEN & gAZ &
                ", PJvbkAN = " & gAZ & mPROJEKT.PJvbkAN & gAZ &
                ", PJvbkSF = " & gAZ & mPROJEKT.PJvbkSF & gAZ &
                ", PJrekreis = " & gAZ & mPROJEKT.PJrekreis & gAZ &
                ", PJvksperre = " & gAZ & mPROJEKT.PJvksperre & gAZ &
                ", PJprsperre = " & gAZ & mPROJEKT.PJprsperre & gAZ &
                ", PJkostenRE = " & gAZ & CStr(mPROJEKT.PJkostenRE) & gAZ &
                ", PJerloesRE = " & gAZ & CStr(mPROJEKT.PJerloesRE) & gAZ &
                ", PJmwstproz = " & gAZ & StrFld(mPROJEKT.PJmwstproz) & gAZ &
                ", PJuegabe = " & gAZ & CStr(mPROJEKT.PJuegabe) & gAZ &
                ", PJrohliste = " & gAZ & mPROJEKT.PJrohliste & gAZ &
                ", PJlogo = " & gAZ & mPROJEKT.PJlogo & gAZ &
                ", PJdb1vj = " & gAZ & StrFld(mPROJEKT.PJdb1vj) & gAZ &
                "  WHERE PJprojektnr = " & CStr(mPROJEKT.PJprojektnr)
        ' The first statement, built above, runs only now, inside a transaction on the shared
        ' gCnn, which must be open. Each value sits between two gAZ. Numbers go through CStr and
        ' decimal fields through StrFld. PJweb is written without gAZ, and the WHERE compares
        ' PJprojektnr unquoted; project 4711 gives "WHERE PJprojektnr = 4711". A second
        ' BeginTransaction on gCnn while this one is pending would throw, since OleDbConnection
        ' does not support parallel transactions.
        tmTrans = gCnn.BeginTransaction()
        tmCommand = New OleDb.OleDbCommand(tmSQL, gCnn)
        ' While a local transaction is pending on gCnn, OleDb refuses to execute a command whose
        ' Transaction is not set. Without this line the first statement would fail and land in
        ' Err_Renamed.
        tmCommand.Transaction = tmTrans
        ' When OleCommand returns False, the pending transaction is rolled back here and the
        ' function returns False. This skips Err_Renamed, so this method shows no message of its
        ' own.
        If OleCommand(tmCommand, "PROJEKT") = False Then tmTrans.Rollback() : Exit Function

        ' The remaining columns go into a second UPDATE on the same row. It also sets PJaeda to
        ' Now and PJaeuser to gWinUser, which renews the stored stamp that CheckAEDA compares on
        ' the next update, while the caller's mPROJEKT keeps its old PJaeda. CStr(Now) and the
        ' other CStr dates follow the current culture's date format. The VS columns go in without
        ' gAZ, like PJweb, and PJeinheitenM2 is taken from the field mPJeinheitenM2 rather than a
        ' property.
        tmSQL = "UPDATE PROJEKT set PJfinanzierung = " & gAZ & mPROJEKT.PJfinanzierung & gAZ &
                ", PJgarantie = " & gAZ & CStr(mPROJEKT.PJgarantie) & gAZ &
                ", PJgewerbe = " & gAZ & CStr(mPROJEKT.PJgewerbe) & gAZ &
                ", PJkostenREvvk = " & gAZ & StrFld(mPROJEKT.PJkostenREvvk) & gAZ &
                ", PJanteil = " & gAZ & StrFld(mPROJEKT.PJanteil) & gAZ &
                ", PJuegabe2 = " & gAZ & CStr(mPROJEKT.PJuegabe2) & gAZ &
                ", PJuegabe3 = " & gAZ & CStr(mPROJEKT.PJuegabe3) & gAZ &
                ", PJuegabe4 = " & gAZ & CStr(mPROJEKT.PJuegabe4) & gAZ &
                ", PJuegabe5 = " & gAZ & CStr(mPROJEKT.PJuegabe5) & gAZ &
                ", PJuegabeP = " & gAZ & StrFld(mPROJEKT.PJuegabeP) & gAZ &
                ", PJuegabeP2 = " & gAZ & StrFld(mPROJEKT.PJuegabeP2) & gAZ &
                ", PJuegabeP3 = " & gAZ & StrFld(mPROJEKT.PJuegabeP3) & gAZ &
                ", PJuegabeP4 = " & gAZ & StrFld(mPROJEKT.PJuegabeP4) & gAZ &
                ", PJuegabeP5 = " & gAZ & StrFld(mPROJEKT.PJuegabeP5) & gAZ &
                ", PJeinheitenM2 = " & gAZ & StrFld(mPROJEKT.mPJeinheitenM2) & gAZ &
                ", PJgewerbeM2 = " & gAZ & StrFld(mPROJEKT.PJgewerbeM2) & gAZ &
                ", PJuserPF1 = " & gAZ & mPROJEKT.PJuserPF1 & gAZ &
                ", PJuserPF2 = " & gAZ & mPROJEKT.PJuserPF2 & gAZ &
                ", PJdirCloud = " & gAZ & mPROJEKT.PJdirCloud & gAZ &
                ", PJdirCQR = " & gAZ & mPROJEKT.PJdirCQR & gAZ &
                ", PJmailQR = " & gAZ & mPROJEKT.PJmailQR & gAZ &
                ", PJvertrag = " & gAZ & CStr(mPROJEKT.PJvertrag) & gAZ &
                ", PJbasvst = " & gAZ & mPROJEKT.PJbasvst & gAZ &
                ", PJvbkbmd = " & gAZ & mPROJEKT.PJvbkbmd & gAZ &
                ", PJfertigplan = " & gAZ & CStr(mPROJEKT.PJfertigplan) & gAZ &
                ", PJlaufzeitHbMon = " & gAZ & CStr(mPROJEKT.PJlaufzeitHbMon) & gAZ &
                ", PJprojektnrMng = " & gAZ & CStr(mPROJEKT.PJprojektnrMng) & gAZ &
                ", PJnabzvst = " & gAZ & StrFld(mPROJEKT.PJnabzvst) & gAZ &
                ", PJzahlplan = " & gAZ & mPROJEKT.PJzahlplan & gAZ &
                ", PJhwbwert = " & gAZ & StrFld(mPROJEKT.PJhwbwert) & gAZ &
                ", PJhwbklasse = " & gAZ & mPROJEKT.PJhwbklasse & gAZ &
                ", PJland3 = " & gAZ & mPROJEKT.PJland3 & gAZ &
                ", PJbezug = " & gAZ & CStr(mPROJEKT.PJbezug) & gAZ &
                ", PJlq = " & gAZ & CStr(mPROJEKT.PJlq) & gAZ &
                ", PJlqbbf = " & gAZ & CStr(mPROJEKT.PJlqbbf) & gAZ &
                ", PJlqman = " & gAZ & CStr(mPROJEKT.PJlqman) & gAZ &
                ", PJliquid= " & gAZ & CStr(mPROJEKT.PJliquid) & gAZ &
                ", PJfingst= " & gAZ & CStr(mPROJEKT.PJfingst) & gAZ &
                ", PJfinbau= " & gAZ & CStr(mPROJEKT.PJfinbau) & gAZ &
                ", PJfinbauvk = " & gAZ & CStr(mPROJEKT.PJfinbauvk) & gAZ &
                ", PJeigen = " & gAZ & CStr(mPROJEKT.PJeigen) & gAZ &
                ", PJzins = " & gAZ & StrFld(mPROJEKT.PJzins) & gAZ &
                ", PQbaubeginn = " & gAZ & CStr(mPROJEKT.PQbaubeginn) & gAZ &
                ", PQrohbau = " & gAZ & CStr(mPROJEKT.PQrohbau) & gAZ &
                ", PQdach = " & gAZ & CStr(mPROJEKT.PQdach) & gAZ &
                ", PQinstall= " & gAZ & CStr(mPROJEKT.PQinstall) & gAZ &
                ", PQfenster= " & gAZ & CStr(mPROJEKT.PQfenster) & gAZ &
                ", PQfliesen = " & gAZ & CStr(mPROJEKT.PQfliesen) & gAZ &
                ", PQbezug = " & gAZ & CStr(mPROJEKT.PQbezug) & gAZ &
                ", PQfertigdat = " & gAZ & CStr(mPROJEKT.PQfertigdat) & gAZ &
                ", PQbaubeginnP = " & gAZ & StrFld(mPROJEKT.PQbaubeginnP) & gAZ &
                ", PQrohbauP = " & gAZ & StrFld(mPROJEKT.PQrohbauP) & gAZ &
                ", PQdachP = " & gAZ & StrFld(mPROJEKT.PQdachP) & gAZ &
                ", PQinstallP = " & gAZ & StrFld(mPROJEKT.PQinstallP) & gAZ &
                ", PQfensterP = " & gAZ & StrFld(mPROJEKT.PQfensterP) & gAZ &
                ", PQfliesenP = " & gAZ & StrFld(mPROJEKT.PQfliesenP) & gAZ &
                ", PQbezugP = " & gAZ & StrFld(mPROJEKT.PQbezugP) & gAZ &
                ", PQfertigdatP = " & gAZ & StrFld(mPROJEKT.PQfertigdatP) & gAZ &
                ", PJwbffix = " & gAZ & StrFld(mPROJEKT.PJwbffix) & gAZ &
                ", PJbaubeginnVS = " & CStr(mPROJEKT.PJbaubeginnVS) &
                ", PJrohbauVS = " & CStr(mPROJEKT.PJrohbauVS) &
                ", PJfensterVS = " & CStr(mPROJEKT.PJfensterVS) &
                ", PJinstallVS = " & CStr(mPROJEKT.PJinstallVS) &
                ", PJdachVS = " & CStr(mPROJEKT.PJdachVS) &
                ", PJfliesenVS = " & CStr(mPROJEKT.PJfliesenVS) &
                ", PJfertigdatVS = " & CStr(mPROJEKT.PJfertigdatVS) &
                ", PJbezugVS = " & CStr(mPROJEKT.PJbezugVS) &
                ", PJteamlk = " & gAZ & mPROJEKT.PJteamlk & gAZ &
                ", PJteamlp = " & gAZ & mPROJEKT.PJteamlp & gAZ &
                ", PJteamvk = " & gAZ & mPROJEKT.PJteamvk & gAZ &
                ", PJteambl = " & gAZ & mPROJEKT.PJteambl & gAZ &
                ", PJfoto = " & gAZ & CStr(mPROJEKT.PJfoto) & gAZ &
                ", PJaedatBAS = " & gAZ & CStr(mPROJEKT.PJaedatBAS) & gAZ &
                ", PJaeuserBAS = " & gAZ & mPROJEKT.PJaeuserBAS & gAZ &
                ", PJdateinr = " & gAZ & CStr(mPROJEKT.PJdateinr) & gAZ &
                ", PJdatverk = " & gAZ & CStr(mPROJEKT.PJdatverk) & gAZ &
                ", PJaeda = " & gAZ & CStr(Now) & gAZ &
                ", PJaeuser = " & gAZ & gWinUser & gAZ &
                ", PJloek = " & gAZ & mPROJEKT.PJloek & gAZ &
                ", PJerda = " & gAZ & CStr(mPROJEKT.PJerda) & gAZ &
                ", PJeruser = " & gAZ & mPROJEKT.PJeruser & gAZ &
                "  WHERE PJprojektnr = " & CStr(mPROJEKT.PJprojektnr)

        tmCommand = New OleDb.OleDbCommand(tmSQL, gCnn)
        ' This is needed for the same reason as on the first command: the transaction is still
        ' pending on gCnn.
        tmCommand.Transaction = tmTrans
        ' A failure here also rolls back the first UPDATE, so the row keeps all its old values.
        ' The two statements are never committed one without the other.
        If OleCommand(tmCommand, "PROJEKT") = False Then tmTrans.Rollback() : Exit Function

        ' Both statements become permanent together here. An error raised by Commit itself goes to
        ' Err_Renamed, which then calls Rollback on the same transaction.
        tmTrans.Commit()
        ' Without this Return, execution would run on into Err_Renamed, roll back and show a
        ' message.
        Return True

' This is reached only through On Error; Err still holds the number and text of the error that
' jumped here.
Err_Renamed:
        ' Undoes whatever the first statement wrote when the error came after BeginTransaction. If
        ' Rollback itself raises an error, it is not handled here and reaches the caller.
        If tmTrans IsNot Nothing Then tmTrans.Rollback()
        ' The message shows only Err.Number and Err.Description, not which statement or value
        ' failed.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update PROJEKT")
        ' Every failure path ends in False, the same value as a failed change-stamp check, so the
        ' return value alone does not tell which step failed.
        Return False

    End Function

End Class
