Imports System.Data.OleDb
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Partial Public Class PROJEKT

#Region "Insert PROJEKT"


    ''' <summary>
    ''' Writes one project record into the PROJEKT table by building a single INSERT statement from
    ''' the fields of the passed object and running it on the shared connection gCnn. Before the
    ''' statement is built, the deletion flag PJloek is normalized and the object is handed to
    ''' Replace_Az, so whatever those two steps change ends up in the SQL text. The statement is
    ''' executed through OleCommand, whose result decides the return value. Any runtime error raised
    ''' along the way is routed by On Error to the handler at label L0, which shows a message box
    ''' and returns False. The creation and last-change audit columns are filled from Now() and
    ''' gWinUser rather than from the object, and the caller gets True only when no error occurred
    ''' and OleCommand reported success.
    ''' </summary>
    Public Function Insert_PROJEKT(ByVal mPROJEKT As PROJEKT) As Boolean
        'Werte in DB-Tabelle eintragen

        On Error GoTo L0

        ' The flag is forced into exactly two states: "*" is kept, and any other content, for
        ' example "X" or Nothing (which VB compares as an empty string), is overwritten with a
        ' single space. PROJEKT is a class, so the parameter refers to the caller's object even
        ' though it is ByVal, and the caller's instance also carries the normalized value after
        ' the call, whether or not the insert succeeds.
        If mPROJEKT.PJloek <> "*" Then
            ' The space is written here, before the SQL text is assembled, so the PJloek value in
            ' the VALUES list is always either "*" or a single space. If this step were moved
            ' below the statement construction, the caller's unnormalized value would reach the
            ' table instead.
            mPROJEKT.PJloek = " "
        End If

        ' Replace_Az receives the whole object before any field is read into the statement. The
        ' SQL is built by plain concatenation, so any change it makes to the field contents must
        ' happen at this point to appear in the inserted row. Calling it after the string is built
        ' would have no effect on this insert. Like the PJloek step, it works on the caller's own
        ' object.
        Replace_Az(mPROJEKT)

        ' The command object is created only once the complete statement text exists. It is bound
        ' to the shared connection gCnn, not to a connection opened or closed inside this method.
        Dim sqlCmd As OleDbCommand

        ' Columns and values are paired purely by position, and both lists currently have the same
        ' length and order. Adding, removing or moving a column needs the identical change in the
        ' VALUES list; otherwise the database rejects the statement or stores values under the
        ' wrong column. Most values are wrapped in gAZ on both sides, and numeric-style fields go
        ' through StrFld first. PJweb and the eight ...VS fields are concatenated bare, so their
        ' string form must already be a valid literal for their columns. The last four values
        ' ignore the object: PJaeda and PJerda both get Now(), and PJaeuser and PJeruser both get
        ' gWinUser.
        Dim sqlstr As String = "INSERT INTO PROJEKT " &
                                  "(PJprojektnr, PJname, PJbereich, PJprojektstatus, PJprojektart, PJkurzzeichen, " &
                                   "PJort, PJplz, PJstrasse, PJlage, PJkggemeinde, PJgstnummer, PJeinlagezahl, PJadfinbank, " &
                                  "PJadtreuhaender, PJadversicherung, PJadbauleiter, PJadenergie, " &
                                  "PJadgas, PJadhausverwaltung, PJadbauherr, PJeinheiten, PJgewerbe, PJtiefgarage, " &
                                  "PJabstellplaetze, PJparkplaetze, PJbaunutzungsziffer, PJbaumassezahl, PJwbf, PJwbfmax, PJwbffix, PJsteuertyp, " &
                                  "PJustproz, PJsollzins, PJhabenzins, " &
                                  "PJbeginndat, PJbaubeginn, PJbauzeit, PJfertigdat, PJendedat, " &
                                  "PJgrundflaeche, PJgrundflaechenetto, PJbrugeschfl, PJbrugeschflUG, PJkubatur, PJnutzwerte, " &
                                  "PJgrundbuchsanteile, PJnetflwohnen, PJnetflbuero, PJnetflgeschaeft, PJnetflgesamt, PJfllagerkeller, " &
                                  "PJfltiefgarage, PJflallgemeinbereiche, PJbebauteflaeche, PJbefestflaeche, PJwandfaktor, " &
                                  "PJbemerkung, PJvvdokument1, PJvvdokument2, PJwvdokument, PJwvdokument2, PJzfdokument, PJdokRE0, PJdokRE1, " &
                                   "PJdokRE2, PJdokRE3, PJdokRE4, PJdokRE5, PJdokRE6, PJdokRE7, PJdokRE8, PJletztrenr, " &
                                   "PJbankkonto, PJbankiban, PJbankblz, PJbank, PJbankbic, PJbankwortlaut, " &
                                   "PJbankkontoMV, PJbankibanMV, PJbankMV, PJbankblzMV, PJbankbicMV, PJbankwortlautMV, " &
                                   "PJbankkontoTH, PJbankibanTH, PJbankTH, PJbankblzTH, PJbankbicTH, PJbankwortlautTH, " &
                                   "PJfotodir, PJprojektnrDok, PJprojektnrMng, PJgrundkosten, PJweb, " &
                                   "PJmandant, PJlaufzeitHb, PJlaufzeitHbMon, PJvertrag, PJwcd, " &
                                   "PJland, PJland2, PJland3, " &
                                   "PJvorkalk, PJstamm, PJrohbau, PJfenster, PJinstall, PJdach, PJfliesen, " &
                                   "PJuserfibu, PJuserfibu2, PJuserZF, PJuserZF2, PJsachb, PJuserMNG, PJmailref, " &
                                   "PJvbkEN, PJvbkAN, PJvbkSF, PJrekreis, PJvksperre, PJprsperre, " &
                                   "PJkvkreg, PJkostenRE, PJkostenREvvk, PJerloesRE, PJmwstproz, " &
                                   "PJuegabe, PJuegabe2, PJuegabe3, PJuegabe4, PJuegabe5, " &
                                   "PJuegabeP, PJuegabeP2, PJuegabeP3, PJuegabeP4, PJuegabeP5, " &
                                   "PJrohliste, PJlogo, PJdb1vj, PJgarantie, PJfinanzierung, PJanteil, " &
                                   "PJeinheitenM2, PJgewerbeM2, PJuserPF1, PJuserPF2, PJdirCloud, PJdirCQR, PJmailQR, " &
                                   "PJhwbwert, PJhwbklasse, PJbasvst, PJnabzvst, PJzahlplan, PJvbkbmd, PJfertigplan, PJbezug, " &
                                   "PJlq, PJlqbbf, PJlqman, PJliquid, " &
                                   "PJfingst, PJfinbau, PJfinbauvk, " &
                                   "PJeigen, PJzins, PJdateinr, PJdatverk, " &
                                   "PQbaubeginn, PQrohbau, PQdach, PQinstall, PQfenster, PQfliesen, PQbezug, PQfertigdat, " &
                                   "PQbaubeginnP, PQrohbauP, PQdachP, PQinstallP, PQfensterP, PQfliesenP, PQbezugP, PQfertigdatP, " &
                                   "PJbaubeginnVS, PJrohbauVS, PJfensterVS, PJinstallVS, PJdachVS, PJfliesenVS, PJfertigdatVS, PJbezugVS, " &
                                   "PJteamlk, PJteamlp, PJteamvk, PJteambl, PJfoto, " &
                                   "PJaedatBAS, PJaeuserBAS, " &
                                   "PJloek, PJaeda, PJaeuser, PJerda, PJeruser) " &
                                   "VALUES (" &
                                         gAZ & mPROJEKT.PJprojektnr & gAZ & ", " &
                                         gAZ & mPROJEKT.PJname & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbereich & gAZ & ", " &
                                         gAZ & mPROJEKT.PJprojektstatus & gAZ & ", " &
                                         gAZ & mPROJEKT.PJprojektart & gAZ & ", " &
                                         gAZ & mPROJEKT.PJkurzzeichen & gAZ & ", " &
                                         gAZ & mPROJEKT.PJort & gAZ & ", " &
                                         gAZ & mPROJEKT.PJplz & gAZ & ", " &
                                         gAZ & mPROJEKT.PJstrasse & gAZ & ", " &
                                         gAZ & mPROJEKT.PJlage & gAZ & ", " &
                                         gAZ & mPROJEKT.PJkggemeinde & gAZ & ", " &
                                         gAZ & mPROJEKT.PJgstnummer & gAZ & ", " &
                                         gAZ & mPROJEKT.PJeinlagezahl & gAZ & ", " &
                                         gAZ & mPROJEKT.PJadfinbank & gAZ & ", " &
                                         gAZ & mPROJEKT.PJadtreuhaender & gAZ & ", " &
                                         gAZ & mPROJEKT.PJadversicherung & gAZ & ", " &
                                         gAZ & mPROJEKT.PJadbauleiter & gAZ & ", " &
                                         gAZ & mPROJEKT.PJadenergie & gAZ & ", " &
                                         gAZ & mPROJEKT.PJadgas & gAZ & ", " &
                                         gAZ & mPROJEKT.PJadhausverwaltung & gAZ & ", " &
                                         gAZ & mPROJEKT.PJadbauherr & gAZ & ", " &
                                         gAZ & mPROJEKT.PJeinheiten & gAZ & ", " &
                                         gAZ & mPROJEKT.PJgewerbe & gAZ & ", " &
                                         gAZ & mPROJEKT.PJtiefgarage & gAZ & ", " &
                                         gAZ & mPROJEKT.PJabstellplaetze & gAZ & ", " &
                                         gAZ & mPROJEKT.PJparkplaetze & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJbaunutzungsziffer) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJbaumassezahl) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJwbf) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJwbfmax) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJwbffix) & gAZ & ", " &
                                         gAZ & mPROJEKT.PJsteuertyp & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJustproz) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJsollzins) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJhabenzins) & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbeginndat & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbaubeginn & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbauzeit & gAZ & ", " &
                                         gAZ & mPROJEKT.PJfertigdat & gAZ & ", " &
                                         gAZ & mPROJEKT.PJendedat & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJgrundflaeche) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJgrundflaechenetto) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJbrugeschfl) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJbrugeschflUG) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJkubatur) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJnutzwerte) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJgrundbuchsanteile) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJnetflwohnen) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJnetflbuero) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJnetflgeschaeft) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJnetflgesamt) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJfllagerkeller) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJfltiefgarage) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJflallgemeinbereiche) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJbebauteflaeche) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJbefestflaeche) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJwandfaktor) & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbemerkung & gAZ & ", " &
                                         gAZ & mPROJEKT.PJvvdokument1 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJvvdokument2 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJwvdokument & gAZ & ", " &
                                         gAZ & mPROJEKT.PJwvdokument2 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJzfdokument & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdokRE0 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdokRE1 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdokRE2 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdokRE3 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdokRE4 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdokRE5 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdokRE6 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdokRE7 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdokRE8 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJletztrenr & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankkonto & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankiban & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankblz & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbank & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankbic & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankWortlaut & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankkontoMV & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankibanMV & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankMV & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankblzMV & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankbicMV & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankWortlautMV & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankkontoTH & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankibanTH & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankTH & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankblzTH & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankbicTH & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbankWortlautTH & gAZ & ", " &
                                         gAZ & mPROJEKT.PJfotodir & gAZ & ", " &
                                         gAZ & mPROJEKT.PJprojektnrDok & gAZ & ", " &
                                         gAZ & mPROJEKT.PJprojektnrMng & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJgrundkosten) & gAZ & ", " &
                                               mPROJEKT.PJweb & ", " &
                                         gAZ & mPROJEKT.PJmandant & gAZ & ", " &
                                         gAZ & mPROJEKT.PJlaufzeitHb & gAZ & ", " &
                                         gAZ & mPROJEKT.PJlaufzeitHbMon & gAZ & ", " &
                                         gAZ & mPROJEKT.PJvertrag & gAZ & ", " &
                                         gAZ & mPROJEKT.PJwcd & gAZ & ", " &
                                         gAZ & mPROJEKT.PJland & gAZ & ", " &
                                         gAZ & mPROJEKT.PJland2 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJland3 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJvorkalk & gAZ & ", " &
                                         gAZ & mPROJEKT.PJstamm & gAZ & ", " &
                                         gAZ & mPROJEKT.PJrohbau & gAZ & ", " &
                                         gAZ & mPROJEKT.PJfenster & gAZ & ", " &
                                         gAZ & mPROJEKT.PJinstall & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdach & gAZ & ", " &
                                         gAZ & mPROJEKT.PJfliesen & gAZ & ", " &
                                         gAZ & mPROJEKT.PJuserfibu & gAZ & ", " &
                                         gAZ & mPROJEKT.PJuserfibu2 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJuserZF & gAZ & ", " &
                                         gAZ & mPROJEKT.PJuserZF2 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJsachb & gAZ & ", " &
                                         gAZ & mPROJEKT.PJuserMNG & gAZ & ", " &
                                         gAZ & mPROJEKT.PJmailref & gAZ & ", " &
                                         gAZ & mPROJEKT.PJvbkEN & gAZ & ", " &
                                         gAZ & mPROJEKT.PJvbkAN & gAZ & ", " &
                                         gAZ & mPROJEKT.PJvbkSF & gAZ & ", " &
                                         gAZ & mPROJEKT.PJrekreis & gAZ & ", " &
                                         gAZ & mPROJEKT.PJvksperre & gAZ & ", " &
                                         gAZ & mPROJEKT.PJprsperre & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJkvkreg) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJkostenRE) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJkostenREvvk) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJerloesRE) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJmwstproz) & gAZ & ", " &
                                         gAZ & mPROJEKT.PJuegabe & gAZ & ", " &
                                         gAZ & mPROJEKT.PJuegabe2 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJuegabe3 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJuegabe4 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJuegabe5 & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJuegabeP) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJuegabeP2) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJuegabeP3) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJuegabeP4) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJuegabeP5) & gAZ & ", " &
                                         gAZ & mPROJEKT.PJrohliste & gAZ & ", " &
                                         gAZ & mPROJEKT.PJlogo & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJdb1vj) & gAZ & ", " &
                                         gAZ & mPROJEKT.PJgarantie & gAZ & ", " &
                                         gAZ & mPROJEKT.PJfinanzierung & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJanteil) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJeinheitenM2) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJgewerbeM2) & gAZ & ", " &
                                         gAZ & mPROJEKT.PJuserPF1 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJuserPF2 & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdirCloud & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdirCQR & gAZ & ", " &
                                         gAZ & mPROJEKT.PJmailQR & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJhwbwert) & gAZ & ", " &
                                         gAZ & mPROJEKT.PJhwbklasse & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbasvst & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJnabzvst) & gAZ & ", " &
                                         gAZ & mPROJEKT.PJzahlplan & gAZ & ", " &
                                         gAZ & mPROJEKT.PJvbkbmd & gAZ & ", " &
                                         gAZ & mPROJEKT.PJfertigplan & gAZ & ", " &
                                         gAZ & mPROJEKT.PJbezug & gAZ & ", " &
                                         gAZ & mPROJEKT.PJlq & gAZ & ", " &
                                         gAZ & mPROJEKT.PJlqbbf & gAZ & ", " &
                                         gAZ & mPROJEKT.PJlqman & gAZ & ", " &
                                         gAZ & mPROJEKT.PJliquid & gAZ & ", " &
                                         gAZ & mPROJEKT.PJfingst & gAZ & ", " &
                                         gAZ & mPROJEKT.PJfinbau & gAZ & ", " &
                                         gAZ & mPROJEKT.PJfinbauvk & gAZ & ", " &
                                         gAZ & mPROJEKT.PJeigen & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PJzins) & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdateinr & gAZ & ", " &
                                         gAZ & mPROJEKT.PJdatverk & gAZ & ", " &
                                         gAZ & mPROJEKT.PQbaubeginn & gAZ & ", " &
                                         gAZ & mPROJEKT.PQrohbau & gAZ & ", " &
                                         gAZ & mPROJEKT.PQdach & gAZ & ", " &
                                         gAZ & mPROJEKT.PQinstall & gAZ & ", " &
                                         gAZ & mPROJEKT.PQfenster & gAZ & ", " &
                                         gAZ & mPROJEKT.PQfliesen & gAZ & ", " &
                                         gAZ & mPROJEKT.PQbezug & gAZ & ", " &
                                         gAZ & mPROJEKT.PQfertigdat & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PQbaubeginnP) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PQrohbauP) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PQdachP) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PQinstallP) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PQfensterP) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PQfliesenP) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PQbezugP) & gAZ & ", " &
                                         gAZ & StrFld(mPROJEKT.PQfertigdatP) & gAZ & ", " &
                                               mPROJEKT.PJbaubeginnVS & ", " &
                                               mPROJEKT.PJrohbauVS & ", " &
                                               mPROJEKT.PJfensterVS & ", " &
                                               mPROJEKT.PJinstallVS & ", " &
                                               mPROJEKT.PJdachVS & ", " &
                                               mPROJEKT.PJfliesenVS & ", " &
                                               mPROJEKT.PJfertigdatVS & ", " &
                                               mPROJEKT.PJbezugVS & ", " &
                                         gAZ & mPROJEKT.PJteamlk & gAZ & ", " &
                                         gAZ & mPROJEKT.PJteamlp & gAZ & ", " &
                                         gAZ & mPROJEKT.PJteamvk & gAZ & ", " &
                                         gAZ & mPROJEKT.PJteambl & gAZ & ", " &
                                         gAZ & mPROJEKT.PJfoto & gAZ & ", " &
                                         gAZ & mPROJEKT.PJaedatBAS & gAZ & ", " &
                                         gAZ & mPROJEKT.PJaeuserBAS & gAZ & ", " &
                                         gAZ & mPROJEKT.PJloek & gAZ & ", " &
                                         gAZ & Now() & gAZ & ", " &
                                         gAZ & gWinUser & gAZ & ", " &
                                         gAZ & Now() & gAZ & ", " &
                                         gAZ & gWinUser & gAZ & ")"

        ' The Now() values reach the text through VB's string conversion, which formats a Date
        ' according to the current culture. The stored text of PJaeda and PJerda therefore follows
        ' the regional settings of the machine running the code. The two Now() calls are evaluated
        ' separately, so the creation and change times can differ slightly if a clock tick falls
        ' between them.
        sqlCmd = New OleDbCommand(sqlstr, gCnn)

        ' OleCommand runs the command and receives the table name "PROJEKT" alongside it. A False
        ' result leaves the method at once with False without passing through L0, so this method
        ' shows no message of its own in that case. Only an exception raised during the call would
        ' be routed to the handler below.
        If Not OleCommand(sqlCmd, "PROJEKT") Then Return False

        ' This explicit return keeps the success path from falling through into the error handler.
        ' Without it, execution would run straight on into L0 after a successful insert, show a
        ' message box and return False, and the caller would treat a stored record as a failure.
        Return True

' This label is reached only through the jump set up by On Error GoTo. That happens after a
' runtime error in any statement between the start of the method and the return above. Errors
' raised inside Replace_Az, StrFld or OleCommand that are not handled there also propagate up and
' land here.
L0:
        ' DupKeyError is given only Err.Description, so the choice between the two messages
        ' depends on the text the provider puts into the error description, not on Err.Number or
        ' the error type.
        If DupKeyError(Err.Description) Then
            ' A duplicate key means a row with the same key values is already in PROJEKT. The user
            ' is told so in a critical message box titled after this method, and the caller then
            ' receives False below.
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert PROJEKT")
        Else
            ' Every other error shows its number and description. This is where failures such as a
            ' column and value count mismatch, a malformed literal or a failed conversion inside
            ' the concatenation become visible.
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert PROJEKT")
        End If
        ' Both branches end here, so the caller sees the same False for a duplicate key, for any
        ' other runtime error and for a False from OleCommand. The return value alone cannot tell
        ' these cases apart, and only the error paths produce a message box in this method.
        Return False

    End Function

#End Region

End Class
