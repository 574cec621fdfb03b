' Looks up one PROJEKT row by its bank IBAN and copies that row's columns into a new PROJEKT
' object. The query removes the spaces from the stored PJbankiban, compares the result with the
' argument, runs on the shared connection gCnn, and reads only the first matching row. Each column
' goes through CheckDBNull with a type tag from enumObjectType before it is stored in the matching
' property, and PJland3 falls back to PJland when it is empty. The caller gets the filled object.
' It gets Nothing when no row matches, and also when any step fails, after an error message box.
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Partial Public Class PROJEKT


    ''' <summary>
    ''' The result depends on one parameterised query and a single Read. gCnn must already be open,
    ''' because OleDbCommand.ExecuteReader throws on a closed connection; that error would then end
    ''' up in the handler at bye. Callers cannot tell "no project with this IBAN" from "lookup
    ''' failed" by the return value, since both give Nothing.
    ''' </summary>
    Function Read_PROJEKT_IBAN(ByVal nPJbankiban As String) As PROJEKT
        Dim sqlString As String
        Dim aCmd As OleDb.OleDbCommand
        ' aDr starts as Nothing and stays that way if the failure happens before ExecuteReader
        ' returns. The handler at bye relies on this when it checks the reader before closing it.
        Dim aDr As OleDb.OleDbDataReader
        ' The object is created before the query runs and is filled in place. On the no-row path
        ' it is replaced by Nothing, so the caller never receives a blank PROJEKT.
        Dim Projekt As New PROJEKT
        ' The handler is set up before any database work. Any failure in building the command,
        ' executing it, or mapping a column therefore jumps to bye, including a column name that
        ' the table does not have.
        On Error GoTo bye
        ' Only the stored value has its spaces stripped; the argument is compared as given. For
        ' example, a stored "XX12 3456 7890" matches the argument "XX1234567890", but an argument
        ' of "XX12 3456 7890" finds nothing. Only PJbankiban is searched, so an IBAN held only in
        ' the MV or TH columns gives no match.
        sqlString = "SELECT * FROM PROJEKT WHERE REPLACE(PJbankiban,' ','') = ?"
        aCmd = New OleDb.OleDbCommand(sqlString, gCnn)
        ' OleDb binds parameters by position, so the name "?" only fills the slot. A Nothing
        ' argument becomes an empty string, which matches rows whose IBAN is empty or made only of
        ' spaces, but never rows where the column is NULL.
        aCmd.Parameters.AddWithValue("?", If(nPJbankiban, ""))
        ' No ORDER BY is given. If several projects share the same IBAN, which one comes back
        ' depends on the order the database returns rows in.
        aDr = aCmd.ExecuteReader
        ' The Boolean result of Read is ignored; the row check is done through HasRows on the next
        ' line. Only this first row is ever mapped.
        aDr.Read()
        If aDr.HasRows Then
            ' From here on, every column is read by name, and CheckDBNull's result goes into the
            ' property of the same name. The type tag passed with each column matches the kind of
            ' property it fills: VbLong, VbString, VbDecimal, VbDate or VbInteger. A new column
            ' needs a line here with the same pattern.
            Projekt.PJprojektnr = CheckDBNull(aDr("PJprojektnr"), enumObjectType.VbLong)
            Projekt.PJname = CheckDBNull(aDr("PJname"), enumObjectType.VbString)
            Projekt.PJbereich = CheckDBNull(aDr("PJbereich"), enumObjectType.VbString)
            Projekt.PJprojektstatus = CheckDBNull(aDr("PJprojektstatus"), enumObjectType.VbString)
            Projekt.PJprojektart = CheckDBNull(aDr("PJprojektart"), enumObjectType.VbString)
            Projekt.PJkurzzeichen = CheckDBNull(aDr("PJkurzzeichen"), enumObjectType.VbString)
            Projekt.PJort = CheckDBNull(aDr("PJort"), enumObjectType.VbString)
            Projekt.PJplz = CheckDBNull(aDr("PJplz"), enumObjectType.VbString)
            Projekt.PJstrasse = CheckDBNull(aDr("PJstrasse"), enumObjectType.VbString)
            Projekt.PJlage = CheckDBNull(aDr("PJlage"), enumObjectType.VbString)
            Projekt.PJkggemeinde = CheckDBNull(aDr("PJkggemeinde"), enumObjectType.VbString)
            Projekt.PJgstnummer = CheckDBNull(aDr("PJgstnummer"), enumObjectType.VbString)
            Projekt.PJeinlagezahl = CheckDBNull(aDr("PJeinlagezahl"), enumObjectType.VbString)
            ' The PJad… columns are all read with the VbLong tag, as are the other counts and
            ' numbers nearby. These values come straight from the row with no lookup of the
            ' records they may refer to.
            Projekt.PJadfinbank = CheckDBNull(aDr("PJadfinbank"), enumObjectType.VbLong)
            Projekt.PJadtreuhaender = CheckDBNull(aDr("PJadtreuhaender"), enumObjectType.VbLong)
            Projekt.PJadversicherung = CheckDBNull(aDr("PJadversicherung"), enumObjectType.VbLong)
            Projekt.PJadbauleiter = CheckDBNull(aDr("PJadbauleiter"), enumObjectType.VbLong)
            Projekt.PJadenergie = CheckDBNull(aDr("PJadenergie"), enumObjectType.VbLong)
            Projekt.PJadgas = CheckDBNull(aDr("PJadgas"), enumObjectType.VbLong)
            Projekt.PJadhausverwaltung = CheckDBNull(aDr("PJadhausverwaltung"), enumObjectType.VbLong)
            Projekt.PJadbauherr = CheckDBNull(aDr("PJadbauherr"), enumObjectType.VbLong)
            Projekt.PJeinheiten = CheckDBNull(aDr("PJeinheiten"), enumObjectType.VbLong)
            Projekt.PJeinheitenM2 = CheckDBNull(aDr("PJeinheitenM2"), enumObjectType.VbDecimal)
            Projekt.PJgewerbe = CheckDBNull(aDr("PJgewerbe"), enumObjectType.VbLong)
            Projekt.PJgewerbeM2 = CheckDBNull(aDr("PJgewerbeM2"), enumObjectType.VbDecimal)
            Projekt.PJtiefgarage = CheckDBNull(aDr("PJtiefgarage"), enumObjectType.VbLong)
            Projekt.PJabstellplaetze = CheckDBNull(aDr("PJabstellplaetze"), enumObjectType.VbLong)
            Projekt.PJparkplaetze = CheckDBNull(aDr("PJparkplaetze"), enumObjectType.VbLong)
            Projekt.PJbaunutzungsziffer = CheckDBNull(aDr("PJbaunutzungsziffer"), enumObjectType.VbDecimal)
            Projekt.PJbaumassezahl = CheckDBNull(aDr("PJbaumassezahl"), enumObjectType.VbDecimal)
            Projekt.PJwbf = CheckDBNull(aDr("PJwbf"), enumObjectType.VbDecimal)
            Projekt.PJwbfmax = CheckDBNull(aDr("PJwbfmax"), enumObjectType.VbDecimal)
            Projekt.PJwbffix = CheckDBNull(aDr("PJwbffix"), enumObjectType.VbDecimal)
            Projekt.PJsteuertyp = CheckDBNull(aDr("PJsteuertyp"), enumObjectType.VbString)
            Projekt.PJustproz = CheckDBNull(aDr("PJustproz"), enumObjectType.VbDecimal)
            Projekt.PJsollzins = CheckDBNull(aDr("PJsollzins"), enumObjectType.VbDecimal)
            Projekt.PJhabenzins = CheckDBNull(aDr("PJhabenzins"), enumObjectType.VbDecimal)
            ' Date columns use the VbDate tag. What they hold when the database value is NULL is
            ' decided entirely by CheckDBNull.
            Projekt.PJbeginndat = CheckDBNull(aDr("PJbeginndat"), enumObjectType.VbDate)
            Projekt.PJbaubeginn = CheckDBNull(aDr("PJbaubeginn"), enumObjectType.VbDate)
            Projekt.PJdateinr = CheckDBNull(aDr("PJdateinr"), enumObjectType.VbDate)
            Projekt.PJdatverk = CheckDBNull(aDr("PJdatverk"), enumObjectType.VbDate)
            Projekt.PJbauzeit = CheckDBNull(aDr("PJbauzeit"), enumObjectType.VbLong)
            Projekt.PJfertigdat = CheckDBNull(aDr("PJfertigdat"), enumObjectType.VbDate)
            Projekt.PJendedat = CheckDBNull(aDr("PJendedat"), enumObjectType.VbDate)
            Projekt.PJgrundflaeche = CheckDBNull(aDr("PJgrundflaeche"), enumObjectType.VbDecimal)
            Projekt.PJgrundflaechenetto = CheckDBNull(aDr("PJgrundflaechenetto"), enumObjectType.VbDecimal)
            Projekt.PJbrugeschfl = CheckDBNull(aDr("PJbrugeschfl"), enumObjectType.VbDecimal)
            Projekt.PJbrugeschflUG = CheckDBNull(aDr("PJbrugeschflUG"), enumObjectType.VbDecimal)
            Projekt.PJkubatur = CheckDBNull(aDr("PJkubatur"), enumObjectType.VbDecimal)
            Projekt.PJnutzwerte = CheckDBNull(aDr("PJnutzwerte"), enumObjectType.VbLong)
            Projekt.PJgrundbuchsanteile = CheckDBNull(aDr("PJgrundbuchsanteile"), enumObjectType.VbLong)
            Projekt.PJnetflwohnen = CheckDBNull(aDr("PJnetflwohnen"), enumObjectType.VbDecimal)
            Projekt.PJnetflbuero = CheckDBNull(aDr("PJnetflbuero"), enumObjectType.VbDecimal)
            Projekt.PJnetflgeschaeft = CheckDBNull(aDr("PJnetflgeschaeft"), enumObjectType.VbDecimal)
            Projekt.PJnetflgesamt = CheckDBNull(aDr("PJnetflgesamt"), enumObjectType.VbDecimal)
            Projekt.PJfllagerkeller = CheckDBNull(aDr("PJfllagerkeller"), enumObjectType.VbDecimal)
            Projekt.PJfltiefgarage = CheckDBNull(aDr("PJfltiefgarage"), enumObjectType.VbDecimal)
            Projekt.PJflallgemeinbereiche = CheckDBNull(aDr("PJflallgemeinbereiche"), enumObjectType.VbDecimal)
            Projekt.PJbebauteflaeche = CheckDBNull(aDr("PJbebauteflaeche"), enumObjectType.VbDecimal)
            Projekt.PJbefestflaeche = CheckDBNull(aDr("PJbefestflaeche"), enumObjectType.VbDecimal)
            Projekt.PJwandfaktor = CheckDBNull(aDr("PJwandfaktor"), enumObjectType.VbDecimal)
            Projekt.PJbemerkung = CheckDBNull(aDr("PJbemerkung"), enumObjectType.VbString)
            Projekt.PJvvdokument1 = CheckDBNull(aDr("PJvvdokument1"), enumObjectType.VbString)
            Projekt.PJvvdokument2 = CheckDBNull(aDr("PJvvdokument2"), enumObjectType.VbString)
            Projekt.PJwvdokument = CheckDBNull(aDr("PJwvdokument"), enumObjectType.VbString)
            Projekt.PJwvdokument2 = CheckDBNull(aDr("PJwvdokument2"), enumObjectType.VbString)
            Projekt.PJzfdokument = CheckDBNull(aDr("PJzfdokument"), enumObjectType.VbString)
            Projekt.PJdokRE0 = CheckDBNull(aDr("PJdokRE0"), enumObjectType.VbString)
            Projekt.PJdokRE1 = CheckDBNull(aDr("PJdokRE1"), enumObjectType.VbString)
            Projekt.PJdokRE2 = CheckDBNull(aDr("PJdokRE2"), enumObjectType.VbString)
            Projekt.PJdokRE3 = CheckDBNull(aDr("PJdokRE3"), enumObjectType.VbString)
            Projekt.PJdokRE4 = CheckDBNull(aDr("PJdokRE4"), enumObjectType.VbString)
            Projekt.PJdokRE5 = CheckDBNull(aDr("PJdokRE5"), enumObjectType.VbString)
            Projekt.PJdokRE6 = CheckDBNull(aDr("PJdokRE6"), enumObjectType.VbString)
            Projekt.PJdokRE7 = CheckDBNull(aDr("PJdokRE7"), enumObjectType.VbString)
            Projekt.PJdokRE8 = CheckDBNull(aDr("PJdokRE8"), enumObjectType.VbString)
            Projekt.PJletztrenr = CheckDBNull(aDr("PJletztrenr"), enumObjectType.VbLong)
            ' Three parallel sets of bank columns follow: the plain ones, those ending in MV, and
            ' those ending in TH. Each set holds konto, iban, bank, blz, bic and Wortlaut, and all
            ' are copied unchanged.
            Projekt.PJbankkonto = CheckDBNull(aDr("PJbankkonto"), enumObjectType.VbString)
            ' The IBAN is returned exactly as stored, spaces included. It can therefore differ
            ' from the argument that matched it, which had no spaces.
            Projekt.PJbankiban = CheckDBNull(aDr("PJbankiban"), enumObjectType.VbString)
            Projekt.PJbankblz = CheckDBNull(aDr("PJbankblz"), enumObjectType.VbString)
            Projekt.PJbank = CheckDBNull(aDr("PJbank"), enumObjectType.VbString)
            Projekt.PJbankbic = CheckDBNull(aDr("PJbankbic"), enumObjectType.VbString)
            Projekt.PJbankWortlaut = CheckDBNull(aDr("PJbankWortlaut"), enumObjectType.VbString)
            Projekt.PJbankkontoMV = CheckDBNull(aDr("PJbankkontoMV"), enumObjectType.VbString)
            Projekt.PJbankibanMV = CheckDBNull(aDr("PJbankibanMV"), enumObjectType.VbString)
            Projekt.PJbankMV = CheckDBNull(aDr("PJbankMV"), enumObjectType.VbString)
            Projekt.PJbankblzMV = CheckDBNull(aDr("PJbankblzMV"), enumObjectType.VbString)
            Projekt.PJbankbicMV = CheckDBNull(aDr("PJbankbicMV"), enumObjectType.VbString)
            Projekt.PJbankWortlautMV = CheckDBNull(aDr("PJbankWortlautMV"), enumObjectType.VbString)
            Projekt.PJbankkontoTH = CheckDBNull(aDr("PJbankkontoTH"), enumObjectType.VbString)
            Projekt.PJbankibanTH = CheckDBNull(aDr("PJbankibanTH"), enumObjectType.VbString)
            Projekt.PJbankTH = CheckDBNull(aDr("PJbankTH"), enumObjectType.VbString)
            Projekt.PJbankblzTH = CheckDBNull(aDr("PJbankblzTH"), enumObjectType.VbString)
            Projekt.PJbankbicTH = CheckDBNull(aDr("PJbankbicTH"), enumObjectType.VbString)
            Projekt.PJbankWortlautTH = CheckDBNull(aDr("PJbankWortlautTH"), enumObjectType.VbString)
            Projekt.PJfotodir = CheckDBNull(aDr("PJfotodir"), enumObjectType.VbString)
            Projekt.PJprojektnrDok = CheckDBNull(aDr("PJprojektnrDok"), enumObjectType.VbLong)
            Projekt.PJprojektnrMng = CheckDBNull(aDr("PJprojektnrMng"), enumObjectType.VbLong)
            Projekt.PJgrundkosten = CheckDBNull(aDr("PJgrundkosten"), enumObjectType.VbDecimal)
            ' PJweb is read with the VbInteger tag, unlike the VbLong columns around it.
            Projekt.PJweb = CheckDBNull(aDr("PJweb"), enumObjectType.VbInteger)
            Projekt.PJmandant = CheckDBNull(aDr("PJmandant"), enumObjectType.VbString)
            Projekt.PJlaufzeitHb = CheckDBNull(aDr("PJlaufzeitHb"), enumObjectType.VbDate)
            Projekt.PJlaufzeitHbMon = CheckDBNull(aDr("PJlaufzeitHbMon"), enumObjectType.VbLong)
            Projekt.PJwcd = CheckDBNull(aDr("PJwcd"), enumObjectType.VbString)
            Projekt.PJland = CheckDBNull(aDr("PJland"), enumObjectType.VbString)
            Projekt.PJland2 = CheckDBNull(aDr("PJland2"), enumObjectType.VbString)
            Projekt.PJland3 = CheckDBNull(aDr("PJland3"), enumObjectType.VbString)
            ' In Visual Basic, comparing with "" is true both for an empty string and for Nothing.
            ' The fallback therefore applies whether CheckDBNull gave back Nothing or an empty
            ' string. PJland must be read before this check, because it is the value that gets
            ' copied.
            If Projekt.PJland3 = "" Then
                Projekt.PJland3 = Projekt.PJland ' fallback
            End If
            Projekt.PJvorkalk = CheckDBNull(aDr("PJvorkalk"), enumObjectType.VbLong)
            Projekt.PJstamm = CheckDBNull(aDr("PJstamm"), enumObjectType.VbLong)
            Projekt.PJvertrag = CheckDBNull(aDr("PJvertrag"), enumObjectType.VbDate)
            Projekt.PJrohbau = CheckDBNull(aDr("PJrohbau"), enumObjectType.VbDate)
            Projekt.PJdach = CheckDBNull(aDr("PJdach"), enumObjectType.VbDate)
            Projekt.PJfenster = CheckDBNull(aDr("PJfenster"), enumObjectType.VbDate)
            Projekt.PJinstall = CheckDBNull(aDr("PJinstall"), enumObjectType.VbDate)
            Projekt.PJfliesen = CheckDBNull(aDr("PJfliesen"), enumObjectType.VbDate)
            Projekt.PJuserfibu = CheckDBNull(aDr("PJuserfibu"), enumObjectType.VbString)
            Projekt.PJuserfibu2 = CheckDBNull(aDr("PJuserfibu2"), enumObjectType.VbString)
            Projekt.PJuserZF = CheckDBNull(aDr("PJuserZF"), enumObjectType.VbString)
            Projekt.PJuserZF2 = CheckDBNull(aDr("PJuserZF2"), enumObjectType.VbString)
            Projekt.PJsachb = CheckDBNull(aDr("PJsachb"), enumObjectType.VbString)
            Projekt.PJuserMNG = CheckDBNull(aDr("PJuserMNG"), enumObjectType.VbString)
            Projekt.PJmailref = CheckDBNull(aDr("PJmailref"), enumObjectType.VbString)
            Projekt.PJvbkEN = CheckDBNull(aDr("PJvbkEN"), enumObjectType.VbString)
            Projekt.PJvbkAN = CheckDBNull(aDr("PJvbkAN"), enumObjectType.VbString)
            Projekt.PJvbkSF = CheckDBNull(aDr("PJvbkSF"), enumObjectType.VbString)
            Projekt.PJrekreis = CheckDBNull(aDr("PJrekreis"), enumObjectType.VbString)
            Projekt.PJvksperre = CheckDBNull(aDr("PJvksperre"), enumObjectType.VbString)
            Projekt.PJprsperre = CheckDBNull(aDr("PJprsperre"), enumObjectType.VbString)
            Projekt.PJkvkreg = CheckDBNull(aDr("PJkvkreg"), enumObjectType.VbDecimal)
            Projekt.PJlagen = CheckDBNull(aDr("PJlagen"), enumObjectType.VbString)
            Projekt.PJlogo = CheckDBNull(aDr("PJlogo"), enumObjectType.VbString)
            Projekt.PJkostenRE = CheckDBNull(aDr("PJkostenRE"), enumObjectType.VbDecimal)
            Projekt.PJkostenREvvk = CheckDBNull(aDr("PJkostenREvvk"), enumObjectType.VbDecimal)
            Projekt.PJerloesRE = CheckDBNull(aDr("PJerloesRE"), enumObjectType.VbDecimal)
            Projekt.PJmwstproz = CheckDBNull(aDr("PJmwstproz"), enumObjectType.VbDecimal)
            ' The five PJuegabe dates are each paired with a decimal of the same number in
            ' PJuegabeP…PJuegabeP5. Both groups are read in that order, and the pairing exists
            ' only in the names.
            Projekt.PJuegabe = CheckDBNull(aDr("PJuegabe"), enumObjectType.VbDate)
            Projekt.PJuegabe2 = CheckDBNull(aDr("PJuegabe2"), enumObjectType.VbDate)
            Projekt.PJuegabe3 = CheckDBNull(aDr("PJuegabe3"), enumObjectType.VbDate)
            Projekt.PJuegabe4 = CheckDBNull(aDr("PJuegabe4"), enumObjectType.VbDate)
            Projekt.PJuegabe5 = CheckDBNull(aDr("PJuegabe5"), enumObjectType.VbDate)
            Projekt.PJuegabeP = CheckDBNull(aDr("PJuegabeP"), enumObjectType.VbDecimal)
            Projekt.PJuegabeP2 = CheckDBNull(aDr("PJuegabeP2"), enumObjectType.VbDecimal)
            Projekt.PJuegabeP3 = CheckDBNull(aDr("PJuegabeP3"), enumObjectType.VbDecimal)
            Projekt.PJuegabeP4 = CheckDBNull(aDr("PJuegabeP4"), enumObjectType.VbDecimal)
            Projekt.PJuegabeP5 = CheckDBNull(aDr("PJuegabeP5"), enumObjectType.VbDecimal)
            Projekt.PJrohliste = CheckDBNull(aDr("PJrohliste"), enumObjectType.VbString)
            Projekt.PJdb1vj = CheckDBNull(aDr("PJdb1vj"), enumObjectType.VbDecimal)
            Projekt.PJgarantie = CheckDBNull(aDr("PJgarantie"), enumObjectType.VbDate)
            Projekt.PJfinanzierung = CheckDBNull(aDr("PJfinanzierung"), enumObjectType.VbString)
            Projekt.PJanteil = CheckDBNull(aDr("PJanteil"), enumObjectType.VbDecimal)
            Projekt.PJekap = CheckDBNull(aDr("PJekap"), enumObjectType.VbDecimal)
            Projekt.PJekapD = CheckDBNull(aDr("PJekapD"), enumObjectType.VbDate)
            Projekt.PJoblg = CheckDBNull(aDr("PJoblg"), enumObjectType.VbDecimal)
            Projekt.PJoblgD = CheckDBNull(aDr("PJoblgD"), enumObjectType.VbDate)
            ' The column names here are spelled PJuserpf1 and PJuserpf2, while the properties are
            ' PJuserPF1 and PJuserPF2. The lookup still succeeds because the OleDbDataReader
            ' indexer falls back to a case-insensitive match when there is no exact one.
            Projekt.PJuserPF1 = CheckDBNull(aDr("PJuserpf1"), enumObjectType.VbString)
            Projekt.PJuserPF2 = CheckDBNull(aDr("PJuserpf2"), enumObjectType.VbString)
            Projekt.PJdirCloud = CheckDBNull(aDr("PJdirCloud"), enumObjectType.VbString)
            Projekt.PJdirCQR = CheckDBNull(aDr("PJdirCQR"), enumObjectType.VbString)
            Projekt.PJmailQR = CheckDBNull(aDr("PJmailQR"), enumObjectType.VbString)
            Projekt.PJbasvst = CheckDBNull(aDr("PJbasvst"), enumObjectType.VbString)
            Projekt.PJnabzvst = CheckDBNull(aDr("PJnabzvst"), enumObjectType.VbDecimal)
            Projekt.PJzahlplan = CheckDBNull(aDr("PJzahlplan"), enumObjectType.VbString)
            Projekt.PJvbkbmd = CheckDBNull(aDr("PJvbkbmd"), enumObjectType.VbString)
            Projekt.PJfertigplan = CheckDBNull(aDr("PJfertigplan"), enumObjectType.VbDate)
            Projekt.PJbezug = CheckDBNull(aDr("PJbezug"), enumObjectType.VbDate)
            Projekt.PJhwbwert = CheckDBNull(aDr("PJhwbwert"), enumObjectType.VbDecimal)
            Projekt.PJhwbklasse = CheckDBNull(aDr("PJhwbklasse"), enumObjectType.VbString)
            Projekt.PJlq = CheckDBNull(aDr("PJlq"), enumObjectType.VbLong)
            Projekt.PJlqbbf = CheckDBNull(aDr("PJlqbbf"), enumObjectType.VbLong)
            Projekt.PJlqman = CheckDBNull(aDr("PJlqman"), enumObjectType.VbLong)
            Projekt.PJliquid = CheckDBNull(aDr("PJliquid"), enumObjectType.VbDate)
            Projekt.PJfingst = CheckDBNull(aDr("PJfingst"), enumObjectType.VbLong)
            Projekt.PJfinbau = CheckDBNull(aDr("PJfinbau"), enumObjectType.VbLong)
            Projekt.PJfinbauvk = CheckDBNull(aDr("PJfinbauvk"), enumObjectType.VbDecimal)
            Projekt.PJeigen = CheckDBNull(aDr("PJeigen"), enumObjectType.VbLong)
            Projekt.PJzins = CheckDBNull(aDr("PJzins"), enumObjectType.VbDecimal)
            ' The PQ… columns repeat the PJ milestone names baubeginn, rohbau, dach, install,
            ' fenster, fliesen, bezug and fertigdat. First come eight dates, then eight decimals
            ' with a P suffix, and the PJ…VS integers follow after them.
            Projekt.PQbaubeginn = CheckDBNull(aDr("PQbaubeginn"), enumObjectType.VbDate)
            Projekt.PQrohbau = CheckDBNull(aDr("PQrohbau"), enumObjectType.VbDate)
            Projekt.PQdach = CheckDBNull(aDr("PQdach"), enumObjectType.VbDate)
            Projekt.PQinstall = CheckDBNull(aDr("PQinstall"), enumObjectType.VbDate)
            Projekt.PQfenster = CheckDBNull(aDr("PQfenster"), enumObjectType.VbDate)
            Projekt.PQfliesen = CheckDBNull(aDr("PQfliesen"), enumObjectType.VbDate)
            Projekt.PQbezug = CheckDBNull(aDr("PQbezug"), enumObjectType.VbDate)
            Projekt.PQfertigdat = CheckDBNull(aDr("PQfertigdat"), enumObjectType.VbDate)
            Projekt.PQbaubeginnP = CheckDBNull(aDr("PQbaubeginnP"), enumObjectType.VbDecimal)
            Projekt.PQrohbauP = CheckDBNull(aDr("PQrohbauP"), enumObjectType.VbDecimal)
            Projekt.PQdachP = CheckDBNull(aDr("PQdachP"), enumObjectType.VbDecimal)
            Projekt.PQinstallP = CheckDBNull(aDr("PQinstallP"), enumObjectType.VbDecimal)
            Projekt.PQfensterP = CheckDBNull(aDr("PQfensterP"), enumObjectType.VbDecimal)
            Projekt.PQfliesenP = CheckDBNull(aDr("PQfliesenP"), enumObjectType.VbDecimal)
            Projekt.PQbezugP = CheckDBNull(aDr("PQbezugP"), enumObjectType.VbDecimal)
            Projekt.PQfertigdatP = CheckDBNull(aDr("PQfertigdatP"), enumObjectType.VbDecimal)
            ' The VS columns use the VbInteger tag, one for each of the same eight milestone
            ' names.
            Projekt.PJbaubeginnVS = CheckDBNull(aDr("PJbaubeginnVS"), enumObjectType.VbInteger)
            Projekt.PJrohbauVS = CheckDBNull(aDr("PJrohbauVS"), enumObjectType.VbInteger)
            Projekt.PJfensterVS = CheckDBNull(aDr("PJfensterVS"), enumObjectType.VbInteger)
            Projekt.PJinstallVS = CheckDBNull(aDr("PJinstallVS"), enumObjectType.VbInteger)
            Projekt.PJdachVS = CheckDBNull(aDr("PJdachVS"), enumObjectType.VbInteger)
            Projekt.PJfliesenVS = CheckDBNull(aDr("PJfliesenVS"), enumObjectType.VbInteger)
            Projekt.PJfertigdatVS = CheckDBNull(aDr("PJfertigdatVS"), enumObjectType.VbInteger)
            Projekt.PJbezugVS = CheckDBNull(aDr("PJbezugVS"), enumObjectType.VbInteger)
            Projekt.PJteamlk = CheckDBNull(aDr("PJteamlk"), enumObjectType.VbString)
            Projekt.PJteamlp = CheckDBNull(aDr("PJteamlp"), enumObjectType.VbString)
            Projekt.PJteamvk = CheckDBNull(aDr("PJteamvk"), enumObjectType.VbString)
            Projekt.PJteambl = CheckDBNull(aDr("PJteambl"), enumObjectType.VbString)
            Projekt.PJfoto = CheckDBNull(aDr("PJfoto"), enumObjectType.VbLong)
            ' The closing group holds the change and creation fields: PJaedatBAS and PJaeuserBAS,
            ' then PJloek, then PJaeda, PJaeuser, PJerda and PJeruser. They are copied as stored
            ' and not checked here.
            Projekt.PJaedatBAS = CheckDBNull(aDr("PJaedatBAS"), enumObjectType.VbDate)
            Projekt.PJaeuserBAS = CheckDBNull(aDr("PJaeuserBAS"), enumObjectType.VbString)
            Projekt.PJloek = CheckDBNull(aDr("PJloek"), enumObjectType.VbString)
            Projekt.PJaeda = CheckDBNull(aDr("PJaeda"), enumObjectType.VbDate)
            Projekt.PJaeuser = CheckDBNull(aDr("PJaeuser"), enumObjectType.VbString)
            Projekt.PJerda = CheckDBNull(aDr("PJerda"), enumObjectType.VbDate)
            Projekt.PJeruser = CheckDBNull(aDr("PJeruser"), enumObjectType.VbString)
            'passt's schon!
        Else
            ' No row matched, so the prebuilt object is dropped and the caller receives Nothing.
            Projekt = Nothing
        End If
        ' The reader is closed on the normal path before the result is handed back. The error path
        ' closes it separately at bye.
        aDr.Close()
        ' Assigning to the function name sets the return value. Exit Function on the next line
        ' keeps the normal path from running into the error handler below.
        Read_PROJEKT_IBAN = Projekt
        Exit Function
bye:
        ' aDr may still be Nothing, or already closed, depending on where the error occurred. Both
        ' checks are needed before Close, so that the handler itself does not raise a second
        ' error.
        If aDr IsNot Nothing AndAlso Not aDr.IsClosed Then aDr.Close()
        ' After the message box the function ends without assigning its name. It therefore returns
        ' Nothing, the default for a reference type, which is the same value as on the no-match
        ' path.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Read_PROJEKT")
    End Function
End Class
