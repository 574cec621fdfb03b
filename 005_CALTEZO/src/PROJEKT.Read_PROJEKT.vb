' Loads one project row from the PROJEKT table by its number and copies every column into a new
' PROJEKT object. It returns Nothing when no row matches or any step fails. A single SELECT runs
' over the connection held in gCnn, and the reader is advanced once. Each column then passes
' through CheckDBNull with a type selector that matches the target property. The only derived
' value is PJland3, which falls back to PJland when empty. Errors jump to one handler that closes
' the reader, shows a message box and returns Nothing, so callers get the same Nothing for a
' missing project and for a failed read.
Imports System
Imports System.Data.OleDb
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Imports GCON.syEreignis

Partial Public Class PROJEKT

    ''' <summary>
    ''' This is an instance method, but it never touches Me. It builds and returns a separate
    ''' PROJEKT, so it can be called on any instance, including a blank one. nPJprojektnr is matched
    ''' against the PJprojektnr column. Callers must test the result for Nothing before using any
    ''' property.
    ''' </summary>
    Public Function Read_PROJEKT(ByVal nPJprojektnr As Long) As PROJEKT
        Dim oCmd As OleDbCommand
        ' oReader stays Nothing until ExecuteReader succeeds. The error handler relies on this to
        ' decide whether there is a reader to close.
        Dim oReader As OleDbDataReader
        Dim strSQL As String
        ' Created up front so the field assignments have a target. It is thrown away and replaced
        ' by Nothing when the query returns no row.
        Dim objPROJEKT As New PROJEKT
        ' From here on, any runtime error transfers control to Fehler instead of reaching the
        ' caller. Examples are an unusable connection, a column name missing from the table, or a
        ' conversion failure inside CheckDBNull.
        On Error GoTo Fehler
        'Projekt einlesen
        strSQL = "SELECT * FROM PROJEKT WHERE PJprojektnr = " & nPJprojektnr
        ' gCnn must already be open. OleDbCommand.ExecuteReader throws on a closed connection, and
        ' that error lands in Fehler.
        oCmd = New OleDbCommand(strSQL, gCnn)
        oReader = oCmd.ExecuteReader()
        ' Read moves to the first row. Its return value is ignored and HasRows is tested instead.
        ' If several rows matched the number, only the first is copied.
        oReader.Read()
        ' When the result has a row, this branch fills the object from the row Read just
        ' positioned on; otherwise the object is dropped.
        If oReader.HasRows Then
            ' Each line pairs a column name with an enumObjectType selector (cLng, cStr, cDec,
            ' cDat or cInt) that tells CheckDBNull what type to produce. The selector must agree
            ' with the property's declared type. A new column needs its own line here with the
            ' matching selector.
            objPROJEKT.PJprojektnr = CheckDBNull(oReader.Item("PJprojektnr"), enumObjectType.cLng)
            objPROJEKT.PJname = CheckDBNull(oReader.Item("PJname"), enumObjectType.cStr)
            objPROJEKT.PJbereich = CheckDBNull(oReader.Item("PJbereich"), enumObjectType.cStr)
            objPROJEKT.PJprojektstatus = CheckDBNull(oReader.Item("PJprojektstatus"), enumObjectType.cStr)
            objPROJEKT.PJprojektart = CheckDBNull(oReader.Item("PJprojektart"), enumObjectType.cStr)
            objPROJEKT.PJkurzzeichen = CheckDBNull(oReader.Item("PJkurzzeichen"), enumObjectType.cStr)
            objPROJEKT.PJort = CheckDBNull(oReader.Item("PJort"), enumObjectType.cStr)
            objPROJEKT.PJplz = CheckDBNull(oReader.Item("PJplz"), enumObjectType.cStr)
            objPROJEKT.PJstrasse = CheckDBNull(oReader.Item("PJstrasse"), enumObjectType.cStr)
            objPROJEKT.PJlage = CheckDBNull(oReader.Item("PJlage"), enumObjectType.cStr)
            objPROJEKT.PJkggemeinde = CheckDBNull(oReader.Item("PJkggemeinde"), enumObjectType.cStr)
            objPROJEKT.PJgstnummer = CheckDBNull(oReader.Item("PJgstnummer"), enumObjectType.cStr)
            objPROJEKT.PJeinlagezahl = CheckDBNull(oReader.Item("PJeinlagezahl"), enumObjectType.cStr)
            ' The eight PJad columns are read as Long numbers, not as text like the address
            ' columns above them.
            objPROJEKT.PJadfinbank = CheckDBNull(oReader.Item("PJadfinbank"), enumObjectType.cLng)
            objPROJEKT.PJadtreuhaender = CheckDBNull(oReader.Item("PJadtreuhaender"), enumObjectType.cLng)
            objPROJEKT.PJadversicherung = CheckDBNull(oReader.Item("PJadversicherung"), enumObjectType.cLng)
            objPROJEKT.PJadbauleiter = CheckDBNull(oReader.Item("PJadbauleiter"), enumObjectType.cLng)
            objPROJEKT.PJadenergie = CheckDBNull(oReader.Item("PJadenergie"), enumObjectType.cLng)
            objPROJEKT.PJadgas = CheckDBNull(oReader.Item("PJadgas"), enumObjectType.cLng)
            objPROJEKT.PJadhausverwaltung = CheckDBNull(oReader.Item("PJadhausverwaltung"), enumObjectType.cLng)
            objPROJEKT.PJadbauherr = CheckDBNull(oReader.Item("PJadbauherr"), enumObjectType.cLng)
            objPROJEKT.PJeinheiten = CheckDBNull(oReader.Item("PJeinheiten"), enumObjectType.cLng)
            ' Whole-number counts such as PJeinheiten and PJgewerbe use cLng. Their M2 companions
            ' and the ratio-like columns that follow use cDec, so the selector has to be chosen
            ' per column, not per block.
            objPROJEKT.PJeinheitenM2 = CheckDBNull(oReader.Item("PJeinheitenM2"), enumObjectType.cDec)
            objPROJEKT.PJgewerbe = CheckDBNull(oReader.Item("PJgewerbe"), enumObjectType.cLng)
            objPROJEKT.PJgewerbeM2 = CheckDBNull(oReader.Item("PJgewerbeM2"), enumObjectType.cDec)
            objPROJEKT.PJtiefgarage = CheckDBNull(oReader.Item("PJtiefgarage"), enumObjectType.cLng)
            objPROJEKT.PJabstellplaetze = CheckDBNull(oReader.Item("PJabstellplaetze"), enumObjectType.cLng)
            objPROJEKT.PJparkplaetze = CheckDBNull(oReader.Item("PJparkplaetze"), enumObjectType.cLng)
            objPROJEKT.PJbaunutzungsziffer = CheckDBNull(oReader.Item("PJbaunutzungsziffer"), enumObjectType.cDec)
            objPROJEKT.PJbaumassezahl = CheckDBNull(oReader.Item("PJbaumassezahl"), enumObjectType.cDec)
            objPROJEKT.PJwbf = CheckDBNull(oReader.Item("PJwbf"), enumObjectType.cDec)
            objPROJEKT.PJwbfmax = CheckDBNull(oReader.Item("PJwbfmax"), enumObjectType.cDec)
            objPROJEKT.PJwbffix = CheckDBNull(oReader.Item("PJwbffix"), enumObjectType.cDec)
            objPROJEKT.PJsteuertyp = CheckDBNull(oReader.Item("PJsteuertyp"), enumObjectType.cStr)
            objPROJEKT.PJustproz = CheckDBNull(oReader.Item("PJustproz"), enumObjectType.cDec)
            objPROJEKT.PJsollzins = CheckDBNull(oReader.Item("PJsollzins"), enumObjectType.cDec)
            objPROJEKT.PJhabenzins = CheckDBNull(oReader.Item("PJhabenzins"), enumObjectType.cDec)
            ' The date block from here to PJendedat uses cDat, with one exception: PJbauzeit is
            ' read as a Long.
            objPROJEKT.PJbeginndat = CheckDBNull(oReader.Item("PJbeginndat"), enumObjectType.cDat)
            objPROJEKT.PJbaubeginn = CheckDBNull(oReader.Item("PJbaubeginn"), enumObjectType.cDat)
            objPROJEKT.PJdateinr = CheckDBNull(oReader.Item("PJdateinr"), enumObjectType.cDat)
            objPROJEKT.PJdatverk = CheckDBNull(oReader.Item("PJdatverk"), enumObjectType.cDat)
            objPROJEKT.PJbauzeit = CheckDBNull(oReader.Item("PJbauzeit"), enumObjectType.cLng)
            objPROJEKT.PJfertigdat = CheckDBNull(oReader.Item("PJfertigdat"), enumObjectType.cDat)
            objPROJEKT.PJendedat = CheckDBNull(oReader.Item("PJendedat"), enumObjectType.cDat)
            objPROJEKT.PJgrundflaeche = CheckDBNull(oReader.Item("PJgrundflaeche"), enumObjectType.cDec)
            objPROJEKT.PJgrundflaechenetto = CheckDBNull(oReader.Item("PJgrundflaechenetto"), enumObjectType.cDec)
            objPROJEKT.PJbrugeschfl = CheckDBNull(oReader.Item("PJbrugeschfl"), enumObjectType.cDec)
            objPROJEKT.PJbrugeschflUG = CheckDBNull(oReader.Item("PJbrugeschflUG"), enumObjectType.cDec)
            objPROJEKT.PJkubatur = CheckDBNull(oReader.Item("PJkubatur"), enumObjectType.cDec)
            objPROJEKT.PJnutzwerte = CheckDBNull(oReader.Item("PJnutzwerte"), enumObjectType.cLng)
            objPROJEKT.PJgrundbuchsanteile = CheckDBNull(oReader.Item("PJgrundbuchsanteile"), enumObjectType.cLng)
            objPROJEKT.PJnetflwohnen = CheckDBNull(oReader.Item("PJnetflwohnen"), enumObjectType.cDec)
            objPROJEKT.PJnetflbuero = CheckDBNull(oReader.Item("PJnetflbuero"), enumObjectType.cDec)
            objPROJEKT.PJnetflgeschaeft = CheckDBNull(oReader.Item("PJnetflgeschaeft"), enumObjectType.cDec)
            objPROJEKT.PJnetflgesamt = CheckDBNull(oReader.Item("PJnetflgesamt"), enumObjectType.cDec)
            objPROJEKT.PJfllagerkeller = CheckDBNull(oReader.Item("PJfllagerkeller"), enumObjectType.cDec)
            objPROJEKT.PJfltiefgarage = CheckDBNull(oReader.Item("PJfltiefgarage"), enumObjectType.cDec)
            objPROJEKT.PJflallgemeinbereiche = CheckDBNull(oReader.Item("PJflallgemeinbereiche"), enumObjectType.cDec)
            objPROJEKT.PJbebauteflaeche = CheckDBNull(oReader.Item("PJbebauteflaeche"), enumObjectType.cDec)
            objPROJEKT.PJbefestflaeche = CheckDBNull(oReader.Item("PJbefestflaeche"), enumObjectType.cDec)
            objPROJEKT.PJwandfaktor = CheckDBNull(oReader.Item("PJwandfaktor"), enumObjectType.cDec)
            objPROJEKT.PJbemerkung = CheckDBNull(oReader.Item("PJbemerkung"), enumObjectType.cStr)
            ' Five document text columns come first. They are followed by nine PJdokRE0 through
            ' PJdokRE8 columns, each copied into its own property.
            objPROJEKT.PJvvdokument1 = CheckDBNull(oReader.Item("PJvvdokument1"), enumObjectType.cStr)
            objPROJEKT.PJvvdokument2 = CheckDBNull(oReader.Item("PJvvdokument2"), enumObjectType.cStr)
            objPROJEKT.PJwvdokument = CheckDBNull(oReader.Item("PJwvdokument"), enumObjectType.cStr)
            objPROJEKT.PJwvdokument2 = CheckDBNull(oReader.Item("PJwvdokument2"), enumObjectType.cStr)
            objPROJEKT.PJzfdokument = CheckDBNull(oReader.Item("PJzfdokument"), enumObjectType.cStr)
            objPROJEKT.PJdokRE0 = CheckDBNull(oReader.Item("PJdokRE0"), enumObjectType.cStr)
            objPROJEKT.PJdokRE1 = CheckDBNull(oReader.Item("PJdokRE1"), enumObjectType.cStr)
            objPROJEKT.PJdokRE2 = CheckDBNull(oReader.Item("PJdokRE2"), enumObjectType.cStr)
            objPROJEKT.PJdokRE3 = CheckDBNull(oReader.Item("PJdokRE3"), enumObjectType.cStr)
            objPROJEKT.PJdokRE4 = CheckDBNull(oReader.Item("PJdokRE4"), enumObjectType.cStr)
            objPROJEKT.PJdokRE5 = CheckDBNull(oReader.Item("PJdokRE5"), enumObjectType.cStr)
            objPROJEKT.PJdokRE6 = CheckDBNull(oReader.Item("PJdokRE6"), enumObjectType.cStr)
            objPROJEKT.PJdokRE7 = CheckDBNull(oReader.Item("PJdokRE7"), enumObjectType.cStr)
            objPROJEKT.PJdokRE8 = CheckDBNull(oReader.Item("PJdokRE8"), enumObjectType.cStr)
            ' PJletztrenr is the only Long in this run of text columns.
            objPROJEKT.PJletztrenr = CheckDBNull(oReader.Item("PJletztrenr"), enumObjectType.cLng)
            ' Three parallel sets of six bank text columns follow: unsuffixed, MV and TH. Each set
            ' holds konto, iban, blz, bank, bic and Wortlaut, though the MV and TH sets read bank
            ' before blz. The order is harmless because every column is fetched by name.
            objPROJEKT.PJbankkonto = CheckDBNull(oReader.Item("PJbankkonto"), enumObjectType.cStr)
            objPROJEKT.PJbankiban = CheckDBNull(oReader.Item("PJbankiban"), enumObjectType.cStr)
            objPROJEKT.PJbankblz = CheckDBNull(oReader.Item("PJbankblz"), enumObjectType.cStr)
            objPROJEKT.PJbank = CheckDBNull(oReader.Item("PJbank"), enumObjectType.cStr)
            objPROJEKT.PJbankbic = CheckDBNull(oReader.Item("PJbankbic"), enumObjectType.cStr)
            objPROJEKT.PJbankWortlaut = CheckDBNull(oReader.Item("PJbankWortlaut"), enumObjectType.cStr)
            objPROJEKT.PJbankkontoMV = CheckDBNull(oReader.Item("PJbankkontoMV"), enumObjectType.cStr)
            objPROJEKT.PJbankibanMV = CheckDBNull(oReader.Item("PJbankibanMV"), enumObjectType.cStr)
            objPROJEKT.PJbankMV = CheckDBNull(oReader.Item("PJbankMV"), enumObjectType.cStr)
            objPROJEKT.PJbankblzMV = CheckDBNull(oReader.Item("PJbankblzMV"), enumObjectType.cStr)
            objPROJEKT.PJbankbicMV = CheckDBNull(oReader.Item("PJbankbicMV"), enumObjectType.cStr)
            objPROJEKT.PJbankWortlautMV = CheckDBNull(oReader.Item("PJbankWortlautMV"), enumObjectType.cStr)
            objPROJEKT.PJbankkontoTH = CheckDBNull(oReader.Item("PJbankkontoTH"), enumObjectType.cStr)
            objPROJEKT.PJbankibanTH = CheckDBNull(oReader.Item("PJbankibanTH"), enumObjectType.cStr)
            objPROJEKT.PJbankTH = CheckDBNull(oReader.Item("PJbankTH"), enumObjectType.cStr)
            objPROJEKT.PJbankblzTH = CheckDBNull(oReader.Item("PJbankblzTH"), enumObjectType.cStr)
            objPROJEKT.PJbankbicTH = CheckDBNull(oReader.Item("PJbankbicTH"), enumObjectType.cStr)
            objPROJEKT.PJbankWortlautTH = CheckDBNull(oReader.Item("PJbankWortlautTH"), enumObjectType.cStr)
            objPROJEKT.PJfotodir = CheckDBNull(oReader.Item("PJfotodir"), enumObjectType.cStr)
            ' PJprojektnrDok and PJprojektnrMng are read as Long, like PJprojektnr itself.
            objPROJEKT.PJprojektnrDok = CheckDBNull(oReader.Item("PJprojektnrDok"), enumObjectType.cLng)
            objPROJEKT.PJprojektnrMng = CheckDBNull(oReader.Item("PJprojektnrMng"), enumObjectType.cLng)
            objPROJEKT.PJgrundkosten = CheckDBNull(oReader.Item("PJgrundkosten"), enumObjectType.cDec)
            ' PJweb uses cInt, an Integer rather than the Long used for most whole-number columns.
            objPROJEKT.PJweb = CheckDBNull(oReader.Item("PJweb"), enumObjectType.cInt)
            objPROJEKT.PJmandant = CheckDBNull(oReader.Item("PJmandant"), enumObjectType.cStr)
            objPROJEKT.PJlaufzeitHb = CheckDBNull(oReader.Item("PJlaufzeitHb"), enumObjectType.cDat)
            objPROJEKT.PJlaufzeitHbMon = CheckDBNull(oReader.Item("PJlaufzeitHbMon"), enumObjectType.cLng)
            objPROJEKT.PJwcd = CheckDBNull(oReader.Item("PJwcd"), enumObjectType.cStr)
            objPROJEKT.PJland = CheckDBNull(oReader.Item("PJland"), enumObjectType.cStr)
            ' PJland2 is copied as is. Only PJland3 gets the fallback below.
            objPROJEKT.PJland2 = CheckDBNull(oReader.Item("PJland2"), enumObjectType.cStr)
            objPROJEKT.PJland3 = CheckDBNull(oReader.Item("PJland3"), enumObjectType.cStr)
            ' VB's = operator treats a Nothing string as equal to "", so this fallback fires for
            ' both an empty and a Nothing value. For example, PJland "AT" with PJland3 "" leaves
            ' PJland3 as "AT", while PJland3 "DE" stays "DE". Only the returned object changes;
            ' the table row is left as stored.
            If objPROJEKT.PJland3 = "" Then
                objPROJEKT.PJland3 = objPROJEKT.PJland
            End If

            ' PJvorkalk and PJstamm are Long. They are followed by six milestone dates, from
            ' PJvertrag to PJfliesen.
            objPROJEKT.PJvorkalk = CheckDBNull(oReader.Item("PJvorkalk"), enumObjectType.cLng)
            objPROJEKT.PJstamm = CheckDBNull(oReader.Item("PJstamm"), enumObjectType.cLng)
            objPROJEKT.PJvertrag = CheckDBNull(oReader.Item("PJvertrag"), enumObjectType.cDat)
            objPROJEKT.PJrohbau = CheckDBNull(oReader.Item("PJrohbau"), enumObjectType.cDat)
            objPROJEKT.PJdach = CheckDBNull(oReader.Item("PJdach"), enumObjectType.cDat)
            objPROJEKT.PJfenster = CheckDBNull(oReader.Item("PJfenster"), enumObjectType.cDat)
            objPROJEKT.PJinstall = CheckDBNull(oReader.Item("PJinstall"), enumObjectType.cDat)
            objPROJEKT.PJfliesen = CheckDBNull(oReader.Item("PJfliesen"), enumObjectType.cDat)
            objPROJEKT.PJuserfibu = CheckDBNull(oReader.Item("PJuserfibu"), enumObjectType.cStr)
            objPROJEKT.PJuserfibu2 = CheckDBNull(oReader.Item("PJuserfibu2"), enumObjectType.cStr)
            objPROJEKT.PJuserZF = CheckDBNull(oReader.Item("PJuserZF"), enumObjectType.cStr)


            objPROJEKT.PJuserZF2 = CheckDBNull(oReader.Item("PJuserZF2"), enumObjectType.cStr)
            objPROJEKT.PJsachb = CheckDBNull(oReader.Item("PJsachb"), enumObjectType.cStr)
            objPROJEKT.PJuserMNG = CheckDBNull(oReader.Item("PJuserMNG"), enumObjectType.cStr)
            objPROJEKT.PJmailref = CheckDBNull(oReader.Item("PJmailref"), enumObjectType.cStr)
            objPROJEKT.PJvbkEN = CheckDBNull(oReader.Item("PJvbkEN"), enumObjectType.cStr)
            objPROJEKT.PJvbkAN = CheckDBNull(oReader.Item("PJvbkAN"), enumObjectType.cStr)
            objPROJEKT.PJvbkSF = CheckDBNull(oReader.Item("PJvbkSF"), enumObjectType.cStr)
            objPROJEKT.PJrekreis = CheckDBNull(oReader.Item("PJrekreis"), enumObjectType.cStr)
            objPROJEKT.PJvksperre = CheckDBNull(oReader.Item("PJvksperre"), enumObjectType.cStr)
            objPROJEKT.PJprsperre = CheckDBNull(oReader.Item("PJprsperre"), enumObjectType.cStr)
            ' PJkvkreg is a Decimal in the middle of text columns.
            objPROJEKT.PJkvkreg = CheckDBNull(oReader.Item("PJkvkreg"), enumObjectType.cDec)
            objPROJEKT.PJlagen = CheckDBNull(oReader.Item("PJlagen"), enumObjectType.cStr)
            objPROJEKT.PJlogo = CheckDBNull(oReader.Item("PJlogo"), enumObjectType.cStr)
            objPROJEKT.PJkostenRE = CheckDBNull(oReader.Item("PJkostenRE"), enumObjectType.cDec)
            objPROJEKT.PJkostenREvvk = CheckDBNull(oReader.Item("PJkostenREvvk"), enumObjectType.cDec)
            objPROJEKT.PJerloesRE = CheckDBNull(oReader.Item("PJerloesRE"), enumObjectType.cDec)
            objPROJEKT.PJmwstproz = CheckDBNull(oReader.Item("PJmwstproz"), enumObjectType.cDec)
            ' Five date columns, PJuegabe to PJuegabe5, pair by suffix with five Decimal columns,
            ' PJuegabeP to PJuegabeP5, read just below.
            objPROJEKT.PJuegabe = CheckDBNull(oReader.Item("PJuegabe"), enumObjectType.cDat)
            objPROJEKT.PJuegabe2 = CheckDBNull(oReader.Item("PJuegabe2"), enumObjectType.cDat)
            objPROJEKT.PJuegabe3 = CheckDBNull(oReader.Item("PJuegabe3"), enumObjectType.cDat)
            objPROJEKT.PJuegabe4 = CheckDBNull(oReader.Item("PJuegabe4"), enumObjectType.cDat)
            objPROJEKT.PJuegabe5 = CheckDBNull(oReader.Item("PJuegabe5"), enumObjectType.cDat)
            objPROJEKT.PJuegabeP = CheckDBNull(oReader.Item("PJuegabeP"), enumObjectType.cDec)


            objPROJEKT.PJuegabeP2 = CheckDBNull(oReader.Item("PJuegabeP2"), enumObjectType.cDec)
            objPROJEKT.PJuegabeP3 = CheckDBNull(oReader.Item("PJuegabeP3"), enumObjectType.cDec)
            objPROJEKT.PJuegabeP4 = CheckDBNull(oReader.Item("PJuegabeP4"), enumObjectType.cDec)
            objPROJEKT.PJuegabeP5 = CheckDBNull(oReader.Item("PJuegabeP5"), enumObjectType.cDec)
            objPROJEKT.PJrohliste = CheckDBNull(oReader.Item("PJrohliste"), enumObjectType.cStr)
            objPROJEKT.PJdb1vj = CheckDBNull(oReader.Item("PJdb1vj"), enumObjectType.cDec)
            objPROJEKT.PJgarantie = CheckDBNull(oReader.Item("PJgarantie"), enumObjectType.cDat)
            objPROJEKT.PJfinanzierung = CheckDBNull(oReader.Item("PJfinanzierung"), enumObjectType.cStr)
            ' PJanteil, PJekap and PJoblg are Decimals. PJekap and PJoblg each have a date
            ' companion with a D suffix.
            objPROJEKT.PJanteil = CheckDBNull(oReader.Item("PJanteil"), enumObjectType.cDec)
            objPROJEKT.PJekap = CheckDBNull(oReader.Item("PJekap"), enumObjectType.cDec)


            objPROJEKT.PJekapD = CheckDBNull(oReader.Item("PJekapD"), enumObjectType.cDat)
            objPROJEKT.PJoblg = CheckDBNull(oReader.Item("PJoblg"), enumObjectType.cDec)
            objPROJEKT.PJoblgD = CheckDBNull(oReader.Item("PJoblgD"), enumObjectType.cDat)
            ' The column is named in lower case ("PJuserpf1") while the property is PJuserPF1. The
            ' lookup still finds the column because the data reader's name lookup falls back to a
            ' case-insensitive match when no exact match exists.
            objPROJEKT.PJuserPF1 = CheckDBNull(oReader.Item("PJuserpf1"), enumObjectType.cStr)
            objPROJEKT.PJuserPF2 = CheckDBNull(oReader.Item("PJuserpf2"), enumObjectType.cStr)
            objPROJEKT.PJdirCloud = CheckDBNull(oReader.Item("PJdirCloud"), enumObjectType.cStr)
            objPROJEKT.PJdirCQR = CheckDBNull(oReader.Item("PJdirCQR"), enumObjectType.cStr)
            objPROJEKT.PJmailQR = CheckDBNull(oReader.Item("PJmailQR"), enumObjectType.cStr)
            objPROJEKT.PJbasvst = CheckDBNull(oReader.Item("PJbasvst"), enumObjectType.cStr)
            objPROJEKT.PJnabzvst = CheckDBNull(oReader.Item("PJnabzvst"), enumObjectType.cDec)
            objPROJEKT.PJzahlplan = CheckDBNull(oReader.Item("PJzahlplan"), enumObjectType.cStr)
            objPROJEKT.PJvbkbmd = CheckDBNull(oReader.Item("PJvbkbmd"), enumObjectType.cStr)
            objPROJEKT.PJfertigplan = CheckDBNull(oReader.Item("PJfertigplan"), enumObjectType.cDat)
            objPROJEKT.PJbezug = CheckDBNull(oReader.Item("PJbezug"), enumObjectType.cDat)
            objPROJEKT.PJhwbwert = CheckDBNull(oReader.Item("PJhwbwert"), enumObjectType.cDec)
            objPROJEKT.PJhwbklasse = CheckDBNull(oReader.Item("PJhwbklasse"), enumObjectType.cStr)
            ' Three Long columns starting with PJlq come before the PJliquid date.
            objPROJEKT.PJlq = CheckDBNull(oReader.Item("PJlq"), enumObjectType.cLng)
            objPROJEKT.PJlqbbf = CheckDBNull(oReader.Item("PJlqbbf"), enumObjectType.cLng)
            objPROJEKT.PJlqman = CheckDBNull(oReader.Item("PJlqman"), enumObjectType.cLng)
            objPROJEKT.PJliquid = CheckDBNull(oReader.Item("PJliquid"), enumObjectType.cDat)
            objPROJEKT.PJfingst = CheckDBNull(oReader.Item("PJfingst"), enumObjectType.cLng)
            objPROJEKT.PJfinbau = CheckDBNull(oReader.Item("PJfinbau"), enumObjectType.cLng)
            objPROJEKT.PJfinbauvk = CheckDBNull(oReader.Item("PJfinbauvk"), enumObjectType.cDec)
            objPROJEKT.PJeigen = CheckDBNull(oReader.Item("PJeigen"), enumObjectType.cLng)
            objPROJEKT.PJzins = CheckDBNull(oReader.Item("PJzins"), enumObjectType.cDec)
            ' The PQ block has eight date columns whose names parallel the PJ milestone dates.
            ' They are followed by eight Decimal columns with a P suffix, one per date and in the
            ' same order.
            objPROJEKT.PQbaubeginn = CheckDBNull(oReader.Item("PQbaubeginn"), enumObjectType.cDat)
            objPROJEKT.PQrohbau = CheckDBNull(oReader.Item("PQrohbau"), enumObjectType.cDat)
            objPROJEKT.PQdach = CheckDBNull(oReader.Item("PQdach"), enumObjectType.cDat)
            objPROJEKT.PQinstall = CheckDBNull(oReader.Item("PQinstall"), enumObjectType.cDat)
            objPROJEKT.PQfenster = CheckDBNull(oReader.Item("PQfenster"), enumObjectType.cDat)
            objPROJEKT.PQfliesen = CheckDBNull(oReader.Item("PQfliesen"), enumObjectType.cDat)
            objPROJEKT.PQbezug = CheckDBNull(oReader.Item("PQbezug"), enumObjectType.cDat)
            objPROJEKT.PQfertigdat = CheckDBNull(oReader.Item("PQfertigdat"), enumObjectType.cDat)
            objPROJEKT.PQbaubeginnP = CheckDBNull(oReader.Item("PQbaubeginnP"), enumObjectType.cDec)
            objPROJEKT.PQrohbauP = CheckDBNull(oReader.Item("PQrohbauP"), enumObjectType.cDec)
            objPROJEKT.PQdachP = CheckDBNull(oReader.Item("PQdachP"), enumObjectType.cDec)
            objPROJEKT.PQinstallP = CheckDBNull(oReader.Item("PQinstallP"), enumObjectType.cDec)
            objPROJEKT.PQfensterP = CheckDBNull(oReader.Item("PQfensterP"), enumObjectType.cDec)
            objPROJEKT.PQfliesenP = CheckDBNull(oReader.Item("PQfliesenP"), enumObjectType.cDec)
            objPROJEKT.PQbezugP = CheckDBNull(oReader.Item("PQbezugP"), enumObjectType.cDec)
            objPROJEKT.PQfertigdatP = CheckDBNull(oReader.Item("PQfertigdatP"), enumObjectType.cDec)
            ' Three PWA text columns are copied without any check on their content.
            objPROJEKT.PJpwaexport = CheckDBNull(oReader.Item("PJpwaexport"), enumObjectType.cStr)
            objPROJEKT.PJpwaemail = CheckDBNull(oReader.Item("PJpwaemail"), enumObjectType.cStr)
            objPROJEKT.PJpwaurl = CheckDBNull(oReader.Item("PJpwaurl"), enumObjectType.cStr)

            ' The eight VS columns, one per milestone name, are read with cInt as Integers. The PJ
            ' and PQ milestone columns use dates and Decimals instead.
            objPROJEKT.PJbaubeginnVS = CheckDBNull(oReader.Item("PJbaubeginnVS"), enumObjectType.cInt)
            objPROJEKT.PJrohbauVS = CheckDBNull(oReader.Item("PJrohbauVS"), enumObjectType.cInt)
            objPROJEKT.PJfensterVS = CheckDBNull(oReader.Item("PJfensterVS"), enumObjectType.cInt)
            objPROJEKT.PJinstallVS = CheckDBNull(oReader.Item("PJinstallVS"), enumObjectType.cInt)
            objPROJEKT.PJdachVS = CheckDBNull(oReader.Item("PJdachVS"), enumObjectType.cInt)
            objPROJEKT.PJfliesenVS = CheckDBNull(oReader.Item("PJfliesenVS"), enumObjectType.cInt)
            objPROJEKT.PJfertigdatVS = CheckDBNull(oReader.Item("PJfertigdatVS"), enumObjectType.cInt)
            objPROJEKT.PJbezugVS = CheckDBNull(oReader.Item("PJbezugVS"), enumObjectType.cInt)

            ' Four team text columns come first, then PJfoto as a Long.
            objPROJEKT.PJteamlk = CheckDBNull(oReader.Item("PJteamlk"), enumObjectType.cStr)
            objPROJEKT.PJteamlp = CheckDBNull(oReader.Item("PJteamlp"), enumObjectType.cStr)
            objPROJEKT.PJteamvk = CheckDBNull(oReader.Item("PJteamvk"), enumObjectType.cStr)
            objPROJEKT.PJteambl = CheckDBNull(oReader.Item("PJteambl"), enumObjectType.cStr)
            objPROJEKT.PJfoto = CheckDBNull(oReader.Item("PJfoto"), enumObjectType.cLng)
            ' The BAS pair and the two pairs below each combine a cDat date with a cStr user
            ' string. They are only copied from the row; this method never sets them.
            objPROJEKT.PJaedatBAS = CheckDBNull(oReader.Item("PJaedatBAS"), enumObjectType.cDat)
            objPROJEKT.PJaeuserBAS = CheckDBNull(oReader.Item("PJaeuserBAS"), enumObjectType.cStr)
            objPROJEKT.PJloek = CheckDBNull(oReader.Item("PJloek"), enumObjectType.cStr)

            objPROJEKT.PJaeda = CheckDBNull(oReader.Item("PJaeda"), enumObjectType.cDat)
            objPROJEKT.PJaeuser = CheckDBNull(oReader.Item("PJaeuser"), enumObjectType.cStr)
            objPROJEKT.PJerda = CheckDBNull(oReader.Item("PJerda"), enumObjectType.cDat)
            objPROJEKT.PJeruser = CheckDBNull(oReader.Item("PJeruser"), enumObjectType.cStr)
        Else
            objPROJEKT = Nothing
        End If

        ' Closing the reader releases the result set on gCnn before returning. This runs on both
        ' the found and the not-found paths.
        oReader.Close()
        ' The result is either the filled object or the Nothing set in the no-row branch.
        Read_PROJEKT = objPROJEKT
        ' Without this exit, the success path would fall into the handler. It would then show a
        ' message box and overwrite the result with Nothing.
        Exit Function
' Reached from any error after On Error GoTo. Err still holds the number and description of the
' failure at this point.
Fehler:
        ' The check covers failures before ExecuteReader returned, such as a closed gCnn, where
        ' oReader is still Nothing. Calling Close on Nothing would raise a new error inside the
        ' handler.
        If oReader IsNot Nothing Then
            oReader.Close()
        End If
        ' The message box is modal, so the call blocks until the user dismisses it. The caption
        ' names this method so the user can tell where the read failed.
        MsgBox(Err.Number & " " & Err.Description, _
            MsgBoxStyle.Critical, _
            "Fehler in Read_PROJEKT")
        ' Any partly filled objPROJEKT is discarded here, so the caller never receives a
        ' half-populated object after a failure partway through the column reads.
        Read_PROJEKT = Nothing
    End Function

End Class
