' Carries the values of a PROJEKT object as a flat set of Get/Set properties. Each property reads
' and writes its own m-prefixed backing field with no validation, conversion or side effect; the
' one exception is PJweb, which passes its value through Boolean. Strings, Long counts and keys,
' Decimal and Double amounts, and Date values sit side by side, and no setter updates any other
' property, so totals and related dates hold whatever a caller last wrote. Replace_Az is the only
' logic: it rewrites double quotes to apostrophes in a hand-picked subset of the String properties
' of a given PROJEKT and returns that same object. Because the subset is listed by hand, a new
' String property keeps its double quotes until a line for it is added to Replace_Az.
Partial Public Class PROJEKT

#Region "Properties"
#End Region

#Region "Replacements"
    ''' <summary>
    ''' Works on the object passed in, not on Me. Each listed property is read, run through
    ''' Strings.Replace with Chr(34), the double quote, as search text and a single apostrophe as
    ''' replacement, and then written back. The caller's instance is therefore changed in place, and
    ''' the returned reference is that same instance. Only String properties appear in the list.
    ''' Being Private, the function can only be called from inside PROJEKT. A Nothing argument fails
    ''' with a NullReferenceException on the first property access.
    ''' </summary>
    Private Function Replace_Az(ByVal mPROJEKT As PROJEKT) As PROJEKT
        'Replace von falschen Anführungszeichen im Text
        mPROJEKT.PJname = Replace(mPROJEKT.PJname, Chr(34), "'")
        ' Each assignment reads and writes only its own property, so the order of these lines does
        ' not affect the result.
        mPROJEKT.PJprojektstatus = Replace(mPROJEKT.PJprojektstatus, Chr(34), "'")
        mPROJEKT.PJprojektart = Replace(mPROJEKT.PJprojektart, Chr(34), "'")
        mPROJEKT.PJkurzzeichen = Replace(mPROJEKT.PJkurzzeichen, Chr(34), "'")
        ' The address and land-register texts, PJort through PJeinlagezahl, are cleaned here.
        ' PJland, PJland2 and PJland3 are not in the list, so a double quote stored in them is
        ' left unchanged.
        mPROJEKT.PJort = Replace(mPROJEKT.PJort, Chr(34), "'")
        mPROJEKT.PJplz = Replace(mPROJEKT.PJplz, Chr(34), "'")
        mPROJEKT.PJstrasse = Replace(mPROJEKT.PJstrasse, Chr(34), "'")
        mPROJEKT.PJlage = Replace(mPROJEKT.PJlage, Chr(34), "'")
        mPROJEKT.PJkggemeinde = Replace(mPROJEKT.PJkggemeinde, Chr(34), "'")
        mPROJEKT.PJgstnummer = Replace(mPROJEKT.PJgstnummer, Chr(34), "'")
        mPROJEKT.PJeinlagezahl = Replace(mPROJEKT.PJeinlagezahl, Chr(34), "'")
        mPROJEKT.PJsteuertyp = Replace(mPROJEKT.PJsteuertyp, Chr(34), "'")
        mPROJEKT.PJbemerkung = Replace(mPROJEKT.PJbemerkung, Chr(34), "'")
        ' All document texts, from PJvvdokument1 through the nine slots PJdokRE0 to PJdokRE8, are
        ' covered. A further slot would need its own line here as well.
        mPROJEKT.PJvvdokument1 = Replace(mPROJEKT.PJvvdokument1, Chr(34), "'")
        mPROJEKT.PJvvdokument2 = Replace(mPROJEKT.PJvvdokument2, Chr(34), "'")
        mPROJEKT.PJwvdokument = Replace(mPROJEKT.PJwvdokument, Chr(34), "'")
        mPROJEKT.PJwvdokument2 = Replace(mPROJEKT.PJwvdokument2, Chr(34), "'")
        mPROJEKT.PJzfdokument = Replace(mPROJEKT.PJzfdokument, Chr(34), "'")
        mPROJEKT.PJdokRE0 = Replace(mPROJEKT.PJdokRE0, Chr(34), "'")
        mPROJEKT.PJdokRE1 = Replace(mPROJEKT.PJdokRE1, Chr(34), "'")
        mPROJEKT.PJdokRE2 = Replace(mPROJEKT.PJdokRE2, Chr(34), "'")
        mPROJEKT.PJdokRE3 = Replace(mPROJEKT.PJdokRE3, Chr(34), "'")
        mPROJEKT.PJdokRE4 = Replace(mPROJEKT.PJdokRE4, Chr(34), "'")
        mPROJEKT.PJdokRE5 = Replace(mPROJEKT.PJdokRE5, Chr(34), "'")
        mPROJEKT.PJdokRE6 = Replace(mPROJEKT.PJdokRE6, Chr(34), "'")
        mPROJEKT.PJdokRE7 = Replace(mPROJEKT.PJdokRE7, Chr(34), "'")
        mPROJEKT.PJdokRE8 = Replace(mPROJEKT.PJdokRE8, Chr(34), "'")
        ' The three bank blocks, the plain one and the ones ending in MV and TH, each list six
        ' fields. All eighteen bank texts leave this function without double quotes.
        mPROJEKT.PJbankkonto = Replace(mPROJEKT.PJbankkonto, Chr(34), "'")
        mPROJEKT.PJbankiban = Replace(mPROJEKT.PJbankiban, Chr(34), "'")
        mPROJEKT.PJbankblz = Replace(mPROJEKT.PJbankblz, Chr(34), "'")
        mPROJEKT.PJbank = Replace(mPROJEKT.PJbank, Chr(34), "'")
        mPROJEKT.PJbankbic = Replace(mPROJEKT.PJbankbic, Chr(34), "'")
        mPROJEKT.PJbankWortlaut = Replace(mPROJEKT.PJbankWortlaut, Chr(34), "'")
        mPROJEKT.PJbankkontoMV = Replace(mPROJEKT.PJbankkontoMV, Chr(34), "'")
        mPROJEKT.PJbankibanMV = Replace(mPROJEKT.PJbankibanMV, Chr(34), "'")
        mPROJEKT.PJbankMV = Replace(mPROJEKT.PJbankMV, Chr(34), "'")
        mPROJEKT.PJbankblzMV = Replace(mPROJEKT.PJbankblzMV, Chr(34), "'")
        mPROJEKT.PJbankbicMV = Replace(mPROJEKT.PJbankbicMV, Chr(34), "'")
        mPROJEKT.PJbankWortlautMV = Replace(mPROJEKT.PJbankWortlautMV, Chr(34), "'")
        mPROJEKT.PJbankkontoTH = Replace(mPROJEKT.PJbankkontoTH, Chr(34), "'")
        mPROJEKT.PJbankibanTH = Replace(mPROJEKT.PJbankibanTH, Chr(34), "'")
        mPROJEKT.PJbankblzTH = Replace(mPROJEKT.PJbankblzTH, Chr(34), "'")
        mPROJEKT.PJbankTH = Replace(mPROJEKT.PJbankTH, Chr(34), "'")
        mPROJEKT.PJbankbicTH = Replace(mPROJEKT.PJbankbicTH, Chr(34), "'")
        mPROJEKT.PJbankWortlautTH = Replace(mPROJEKT.PJbankWortlautTH, Chr(34), "'")
        ' PJbereich, PJmailref, PJrekreis, PJvksperre, PJprsperre, PJlagen and PJlogo are String
        ' properties too, but this list never rewrites them.
        mPROJEKT.PJfotodir = Replace(mPROJEKT.PJfotodir, Chr(34), "'")
        mPROJEKT.PJmandant = Replace(mPROJEKT.PJmandant, Chr(34), "'")
        mPROJEKT.PJwcd = Replace(mPROJEKT.PJwcd, Chr(34), "'")
        mPROJEKT.PJuserfibu = Replace(mPROJEKT.PJuserfibu, Chr(34), "'")
        mPROJEKT.PJuserfibu2 = Replace(mPROJEKT.PJuserfibu2, Chr(34), "'")
        mPROJEKT.PJuserZF = Replace(mPROJEKT.PJuserZF, Chr(34), "'")
        mPROJEKT.PJuserZF2 = Replace(mPROJEKT.PJuserZF2, Chr(34), "'")
        mPROJEKT.PJsachb = Replace(mPROJEKT.PJsachb, Chr(34), "'")
        mPROJEKT.PJuserMNG = Replace(mPROJEKT.PJuserMNG, Chr(34), "'")
        mPROJEKT.PJvbkEN = Replace(mPROJEKT.PJvbkEN, Chr(34), "'")
        mPROJEKT.PJvbkAN = Replace(mPROJEKT.PJvbkAN, Chr(34), "'")
        mPROJEKT.PJvbkSF = Replace(mPROJEKT.PJvbkSF, Chr(34), "'")
        ' The list ends with the user texts. PJaeda and PJerda are Dates and are not touched.
        mPROJEKT.PJloek = Replace(mPROJEKT.PJloek, Chr(34), "'")
        mPROJEKT.PJaeuser = Replace(mPROJEKT.PJaeuser, Chr(34), "'")
        mPROJEKT.PJeruser = Replace(mPROJEKT.PJeruser, Chr(34), "'")
        'Return zum Hauptroutine
        Return mPROJEKT
    End Function
#End Region

#Region "Accessors"
    ''' <summary>
    ''' A Long stored as given. Nothing here checks that it is positive or unique, and it has no
    ''' link to PJprojektnrDok or PJprojektnrMng, which are stored separately.
    ''' </summary>
    Public Property PJprojektnr() As Long
        Get
            Return mPJprojektnr
        End Get
        Set(ByVal value As Long)
            mPJprojektnr = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the text unchanged, Nothing included. Double quotes in it remain until
    ''' Replace_Az is run on the object.
    ''' </summary>
    Public Property PJname() As String
        Get
            Return mPJname
        End Get
        Set(ByVal value As String)
            mPJname = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the neighbouring texts, PJbereich is absent from Replace_Az, so double quotes written
    ''' here are kept.
    ''' </summary>
    Public Property PJbereich() As String
        Get
            Return mPJbereich
        End Get
        Set(ByVal value As String)
            mPJbereich = value
        End Set
    End Property

    Public Property PJprojektstatus() As String
        Get
            Return mPJprojektstatus
        End Get
        Set(ByVal value As String)
            mPJprojektstatus = value
        End Set
    End Property

    Public Property PJprojektart() As String
        Get
            Return mPJprojektart
        End Get
        Set(ByVal value As String)
            mPJprojektart = value
        End Set
    End Property

    Public Property PJkurzzeichen() As String
        Get
            Return mPJkurzzeichen
        End Get
        Set(ByVal value As String)
            mPJkurzzeichen = value
        End Set
    End Property

    Public Property PJort() As String
        Get
            Return mPJort
        End Get
        Set(ByVal value As String)
            mPJort = value
        End Set
    End Property

    Public Property PJplz() As String
        Get
            Return mPJplz
        End Get
        Set(ByVal value As String)
            mPJplz = value
        End Set
    End Property

    Public Property PJstrasse() As String
        Get
            Return mPJstrasse
        End Get
        Set(ByVal value As String)
            mPJstrasse = value
        End Set
    End Property

    Public Property PJlage() As String
        Get
            Return mPJlage
        End Get
        Set(ByVal value As String)
            mPJlage = value
        End Set
    End Property

    Public Property PJkggemeinde() As String
        Get
            Return mPJkggemeinde
        End Get
        Set(ByVal value As String)
            mPJkggemeinde = value
        End Set
    End Property

    Public Property PJgstnummer() As String
        Get
            Return mPJgstnummer
        End Get
        Set(ByVal value As String)
            mPJgstnummer = value
        End Set
    End Property

    Public Property PJeinlagezahl() As String
        Get
            Return mPJeinlagezahl
        End Get
        Set(ByVal value As String)
            mPJeinlagezahl = value
        End Set
    End Property

    ''' <summary>
    ''' PJadfinbank through PJadbauherr are eight Long values stored independently. Each setter
    ''' accepts zero or a negative number without complaint.
    ''' </summary>
    Public Property PJadfinbank() As Long
        Get
            Return mPJadfinbank
        End Get
        Set(ByVal value As Long)
            mPJadfinbank = value
        End Set
    End Property

    Public Property PJadtreuhaender() As Long
        Get
            Return mPJadtreuhaender
        End Get
        Set(ByVal value As Long)
            mPJadtreuhaender = value
        End Set
    End Property

    Public Property PJadversicherung() As Long
        Get
            Return mPJadversicherung
        End Get
        Set(ByVal value As Long)
            mPJadversicherung = value
        End Set
    End Property

    Public Property PJadbauleiter() As Long
        Get
            Return mPJadbauleiter
        End Get
        Set(ByVal value As Long)
            mPJadbauleiter = value
        End Set
    End Property

    Public Property PJadenergie() As Long
        Get
            Return mPJadenergie
        End Get
        Set(ByVal value As Long)
            mPJadenergie = value
        End Set
    End Property

    Public Property PJadgas() As Long
        Get
            Return mPJadgas
        End Get
        Set(ByVal value As Long)
            mPJadgas = value
        End Set
    End Property

    Public Property PJadhausverwaltung() As Long
        Get
            Return mPJadhausverwaltung
        End Get
        Set(ByVal value As Long)
            mPJadhausverwaltung = value
        End Set
    End Property

    Public Property PJadbauherr() As Long
        Get
            Return mPJadbauherr
        End Get
        Set(ByVal value As Long)
            mPJadbauherr = value
        End Set
    End Property

    ''' <summary>
    ''' PJeinheiten and PJeinheitenM2 are stored apart, and so are PJgewerbe and PJgewerbeM2.
    ''' Setting a count leaves its M2 value unchanged, and no total or average is computed.
    ''' </summary>
    Public Property PJeinheiten() As Long
        Get
            Return mPJeinheiten
        End Get
        Set(ByVal value As Long)
            mPJeinheiten = value
        End Set
    End Property

    Public Property PJeinheitenM2() As Decimal
        Get
            Return mPJeinheitenM2
        End Get
        Set(ByVal value As Decimal)
            mPJeinheitenM2 = value
        End Set
    End Property

    Public Property PJgewerbe() As Long
        Get
            Return mPJgewerbe
        End Get
        Set(ByVal value As Long)
            mPJgewerbe = value
        End Set
    End Property

    Public Property PJgewerbeM2() As Decimal
        Get
            Return mPJgewerbeM2
        End Get
        Set(ByVal value As Decimal)
            mPJgewerbeM2 = value
        End Set
    End Property

    Public Property PJtiefgarage() As Long
        Get
            Return mPJtiefgarage
        End Get
        Set(ByVal value As Long)
            mPJtiefgarage = value
        End Set
    End Property

    Public Property PJabstellplaetze() As Long
        Get
            Return mPJabstellplaetze
        End Get
        Set(ByVal value As Long)
            mPJabstellplaetze = value
        End Set
    End Property

    Public Property PJparkplaetze() As Long
        Get
            Return mPJparkplaetze
        End Get
        Set(ByVal value As Long)
            mPJparkplaetze = value
        End Set
    End Property

    ''' <summary>
    ''' These Decimal values have no range check. Zero or a negative value is stored exactly as
    ''' given.
    ''' </summary>
    Public Property PJbaunutzungsziffer() As Decimal
        Get
            Return mPJbaunutzungsziffer
        End Get
        Set(ByVal value As Decimal)
            mPJbaunutzungsziffer = value
        End Set
    End Property

    Public Property PJbaumassezahl() As Decimal
        Get
            Return mPJbaumassezahl
        End Get
        Set(ByVal value As Decimal)
            mPJbaumassezahl = value
        End Set
    End Property

    Public Property PJwbf() As Decimal
        Get
            Return mPJwbf
        End Get
        Set(ByVal value As Decimal)
            mPJwbf = value
        End Set
    End Property

    Public Property PJwbfmax() As Decimal
        Get
            Return mPJwbfmax
        End Get
        Set(ByVal value As Decimal)
            mPJwbfmax = value
        End Set
    End Property

    Public Property PJwbffix() As Decimal
        Get
            Return mPJwbffix
        End Get
        Set(ByVal value As Decimal)
            mPJwbffix = value
        End Set
    End Property

    ''' <summary>
    ''' PJsteuertyp is one of the texts Replace_Az cleans.
    ''' </summary>
    Public Property PJsteuertyp() As String
        Get
            Return mPJsteuertyp
        End Get
        Set(ByVal value As String)
            mPJsteuertyp = value
        End Set
    End Property

    ''' <summary>
    ''' PJustproz, PJsollzins and PJhabenzins are stored as written, with no scaling or bound
    ''' applied by these accessors.
    ''' </summary>
    Public Property PJustproz() As Decimal
        Get
            Return mPJustproz
        End Get
        Set(ByVal value As Decimal)
            mPJustproz = value
        End Set
    End Property

    Public Property PJsollzins() As Decimal
        Get
            Return mPJsollzins
        End Get
        Set(ByVal value As Decimal)
            mPJsollzins = value
        End Set
    End Property

    Public Property PJhabenzins() As Decimal
        Get
            Return mPJhabenzins
        End Get
        Set(ByVal value As Decimal)
            mPJhabenzins = value
        End Set
    End Property

    ''' <summary>
    ''' No ordering between PJbeginndat, PJbaubeginn, PJfertigdat, PJfertigplan and PJendedat is
    ''' enforced. Each setter accepts any Date, so an end before a start is stored as is.
    ''' </summary>
    Public Property PJbeginndat() As Date
        Get
            Return mPJbeginndat
        End Get
        Set(ByVal value As Date)
            mPJbeginndat = value
        End Set
    End Property

    Public Property PJbaubeginn() As Date
        Get
            Return mPJbaubeginn
        End Get
        Set(ByVal value As Date)
            mPJbaubeginn = value
        End Set
    End Property

    ''' <summary>
    ''' PJbauzeit is a plain Long. Changing it does not move PJfertigplan or any other date.
    ''' </summary>
    Public Property PJbauzeit() As Long
        Get
            Return mPJbauzeit
        End Get
        Set(ByVal value As Long)
            mPJbauzeit = value
        End Set
    End Property

    Public Property PJfertigdat() As Date
        Get
            Return mPJfertigdat
        End Get
        Set(ByVal value As Date)
            mPJfertigdat = value
        End Set
    End Property

    Public Property PJfertigplan() As Date
        Get
            Return mPJfertigplan
        End Get
        Set(ByVal value As Date)
            mPJfertigplan = value
        End Set
    End Property

    Public Property PJendedat() As Date
        Get
            Return mPJendedat
        End Get
        Set(ByVal value As Date)
            mPJendedat = value
        End Set
    End Property

    Public Property PJgrundflaeche() As Decimal
        Get
            Return mPJgrundflaeche
        End Get
        Set(ByVal value As Decimal)
            mPJgrundflaeche = value
        End Set
    End Property

    Public Property PJgrundflaechenetto() As Decimal
        Get
            Return mPJgrundflaechenetto
        End Get
        Set(ByVal value As Decimal)
            mPJgrundflaechenetto = value
        End Set
    End Property

    Public Property PJbrugeschfl() As Decimal
        Get
            Return mPJbrugeschfl
        End Get
        Set(ByVal value As Decimal)
            mPJbrugeschfl = value
        End Set
    End Property

    Public Property PJbrugeschflUG() As Decimal
        Get
            Return mPJbrugeschflUG
        End Get
        Set(ByVal value As Decimal)
            mPJbrugeschflUG = value
        End Set
    End Property

    Public Property PJkubatur() As Decimal
        Get
            Return mPJkubatur
        End Get
        Set(ByVal value As Decimal)
            mPJkubatur = value
        End Set
    End Property

    Public Property PJnutzwerte() As Long
        Get
            Return mPJnutzwerte
        End Get
        Set(ByVal value As Long)
            mPJnutzwerte = value
        End Set
    End Property

    Public Property PJgrundbuchsanteile() As Long
        Get
            Return mPJgrundbuchsanteile
        End Get
        Set(ByVal value As Long)
            mPJgrundbuchsanteile = value
        End Set
    End Property

    Public Property PJnetflwohnen() As Decimal
        Get
            Return mPJnetflwohnen
        End Get
        Set(ByVal value As Decimal)
            mPJnetflwohnen = value
        End Set
    End Property

    Public Property PJnetflbuero() As Decimal
        Get
            Return mPJnetflbuero
        End Get
        Set(ByVal value As Decimal)
            mPJnetflbuero = value
        End Set
    End Property

    Public Property PJnetflgeschaeft() As Decimal
        Get
            Return mPJnetflgeschaeft
        End Get
        Set(ByVal value As Decimal)
            mPJnetflgeschaeft = value
        End Set
    End Property

    ''' <summary>
    ''' PJnetflgesamt is stored, not summed from PJnetflwohnen, PJnetflbuero and PJnetflgeschaeft.
    ''' For example, setting the three parts to 100, 50 and 25 leaves PJnetflgesamt at its previous
    ''' value, not 175. A caller that changes a part must also set the total if the two are to
    ''' agree.
    ''' </summary>
    Public Property PJnetflgesamt() As Decimal
        Get
            Return mPJnetflgesamt
        End Get
        Set(ByVal value As Decimal)
            mPJnetflgesamt = value
        End Set
    End Property

    Public Property PJfllagerkeller() As Decimal
        Get
            Return mPJfllagerkeller
        End Get
        Set(ByVal value As Decimal)
            mPJfllagerkeller = value
        End Set
    End Property

    Public Property PJfltiefgarage() As Decimal
        Get
            Return mPJfltiefgarage
        End Get
        Set(ByVal value As Decimal)
            mPJfltiefgarage = value
        End Set
    End Property

    Public Property PJflallgemeinbereiche() As Decimal
        Get
            Return mPJflallgemeinbereiche
        End Get
        Set(ByVal value As Decimal)
            mPJflallgemeinbereiche = value
        End Set
    End Property

    Public Property PJbebauteflaeche() As Decimal
        Get
            Return mPJbebauteflaeche
        End Get
        Set(ByVal value As Decimal)
            mPJbebauteflaeche = value
        End Set
    End Property

    Public Property PJbefestflaeche() As Decimal
        Get
            Return mPJbefestflaeche
        End Get
        Set(ByVal value As Decimal)
            mPJbefestflaeche = value
        End Set
    End Property

    ''' <summary>
    ''' PJwandfaktor is a plain Decimal. None of the other Decimal properties is multiplied by it
    ''' inside these accessors.
    ''' </summary>
    Public Property PJwandfaktor() As Decimal
        Get
            Return mPJwandfaktor
        End Get
        Set(ByVal value As Decimal)
            mPJwandfaktor = value
        End Set
    End Property

    Public Property PJbemerkung() As String
        Get
            Return mPJbemerkung
        End Get
        Set(ByVal value As String)
            mPJbemerkung = value
        End Set
    End Property

    Public Property PJvvdokument1() As String
        Get
            Return mPJvvdokument1
        End Get
        Set(ByVal value As String)
            mPJvvdokument1 = value
        End Set
    End Property

    Public Property PJvvdokument2() As String
        Get
            Return mPJvvdokument2
        End Get
        Set(ByVal value As String)
            mPJvvdokument2 = value
        End Set
    End Property

    Public Property PJwvdokument() As String
        Get
            Return mPJwvdokument
        End Get
        Set(ByVal value As String)
            mPJwvdokument = value
        End Set
    End Property

    Public Property PJwvdokument2() As String
        Get
            Return mPJwvdokument2
        End Get
        Set(ByVal value As String)
            mPJwvdokument2 = value
        End Set
    End Property

    Public Property PJzfdokument() As String
        Get
            Return mPJzfdokument
        End Get
        Set(ByVal value As String)
            mPJzfdokument = value
        End Set
    End Property

    ''' <summary>
    ''' PJdokRE0 to PJdokRE8 are nine separate properties rather than an array, so code that walks
    ''' them must name each one. Replace_Az cleans all nine.
    ''' </summary>
    Public Property PJdokRE0() As String
        Get
            Return mPJdokRE0
        End Get
        Set(ByVal value As String)
            mPJdokRE0 = value
        End Set
    End Property

    Public Property PJdokRE1() As String
        Get
            Return mPJdokRE1
        End Get
        Set(ByVal value As String)
            mPJdokRE1 = value
        End Set
    End Property

    Public Property PJdokRE2() As String
        Get
            Return mPJdokRE2
        End Get
        Set(ByVal value As String)
            mPJdokRE2 = value
        End Set
    End Property

    Public Property PJdokRE3() As String
        Get
            Return mPJdokRE3
        End Get
        Set(ByVal value As String)
            mPJdokRE3 = value
        End Set
    End Property

    Public Property PJdokRE4() As String
        Get
            Return mPJdokRE4
        End Get
        Set(ByVal value As String)
            mPJdokRE4 = value
        End Set
    End Property

    Public Property PJdokRE5() As String
        Get
            Return mPJdokRE5
        End Get
        Set(ByVal value As String)
            mPJdokRE5 = value
        End Set
    End Property

    Public Property PJdokRE6() As String
        Get
            Return mPJdokRE6
        End Get
        Set(ByVal value As String)
            mPJdokRE6 = value
        End Set
    End Property

    Public Property PJdokRE7() As String
        Get
            Return mPJdokRE7
        End Get
        Set(ByVal value As String)
            mPJdokRE7 = value
        End Set
    End Property

    Public Property PJdokRE8() As String
        Get
            Return mPJdokRE8
        End Get
        Set(ByVal value As String)
            mPJdokRE8 = value
        End Set
    End Property

    ''' <summary>
    ''' PJletztrenr is a plain Long. The setter does not compare it with the old value, so it can be
    ''' lowered as well as raised.
    ''' </summary>
    Public Property PJletztrenr() As Long
        Get
            Return mPJletztrenr
        End Get
        Set(ByVal value As Long)
            mPJletztrenr = value
        End Set
    End Property

    ''' <summary>
    ''' Each bank block has its own six texts. Setting a field in the plain block does not copy it
    ''' into the MV or TH block; each block must be written separately.
    ''' </summary>
    Public Property PJbankkonto() As String
        Get
            Return mPJbankkonto
        End Get
        Set(ByVal value As String)
            mPJbankkonto = value
        End Set
    End Property

    Public Property PJbankiban() As String
        Get
            Return mPJbankiban
        End Get
        Set(ByVal value As String)
            mPJbankiban = value
        End Set
    End Property

    Public Property PJbankblz() As String
        Get
            Return mPJbankblz
        End Get
        Set(ByVal value As String)
            mPJbankblz = value
        End Set
    End Property

    Public Property PJbank() As String
        Get
            Return mPJbank
        End Get
        Set(ByVal value As String)
            mPJbank = value
        End Set
    End Property

    Public Property PJbankWortlaut() As String
        Get
            Return mPJbankWortlaut
        End Get
        Set(ByVal value As String)
            mPJbankWortlaut = value
        End Set
    End Property

    Public Property PJbankbic() As String
        Get
            Return mPJbankbic
        End Get
        Set(ByVal value As String)
            mPJbankbic = value
        End Set
    End Property

    Public Property PJbankkontoMV() As String
        Get
            Return mPJbankkontoMV
        End Get
        Set(ByVal value As String)
            mPJbankkontoMV = value
        End Set
    End Property

    Public Property PJbankibanMV() As String
        Get
            Return mPJbankibanMV
        End Get
        Set(ByVal value As String)
            mPJbankibanMV = value
        End Set
    End Property

    Public Property PJbankMV() As String
        Get
            Return mPJbankMV
        End Get
        Set(ByVal value As String)
            mPJbankMV = value
        End Set
    End Property

    Public Property PJbankblzMV() As String
        Get
            Return mPJbankblzMV
        End Get
        Set(ByVal value As String)
            mPJbankblzMV = value
        End Set
    End Property

    Public Property PJbankbicMV() As String
        Get
            Return mPJbankbicMV
        End Get
        Set(ByVal value As String)
            mPJbankbicMV = value
        End Set
    End Property

    Public Property PJbankWortlautMV() As String
        Get
            Return mPJbankWortlautMV
        End Get
        Set(ByVal value As String)
            mPJbankWortlautMV = value
        End Set
    End Property

    Public Property PJbankkontoTH() As String
        Get
            Return mPJbankkontoTH
        End Get
        Set(ByVal value As String)
            mPJbankkontoTH = value
        End Set
    End Property

    Public Property PJbankibanTH() As String
        Get
            Return mPJbankibanTH
        End Get
        Set(ByVal value As String)
            mPJbankibanTH = value
        End Set
    End Property

    Public Property PJbankTH() As String
        Get
            Return mPJbankTH
        End Get
        Set(ByVal value As String)
            mPJbankTH = value
        End Set
    End Property

    Public Property PJbankblzTH() As String
        Get
            Return mPJbankblzTH
        End Get
        Set(ByVal value As String)
            mPJbankblzTH = value
        End Set
    End Property

    Public Property PJbankbicTH() As String
        Get
            Return mPJbankbicTH
        End Get
        Set(ByVal value As String)
            mPJbankbicTH = value
        End Set
    End Property

    Public Property PJbankWortlautTH() As String
        Get
            Return mPJbankWortlautTH
        End Get
        Set(ByVal value As String)
            mPJbankWortlautTH = value
        End Set
    End Property

    ''' <summary>
    ''' PJfotodir is stored as plain text with no check that it names anything existing. Replace_Az
    ''' turns any double quote in it into an apostrophe.
    ''' </summary>
    Public Property PJfotodir() As String
        Get
            Return mPJfotodir
        End Get
        Set(ByVal value As String)
            mPJfotodir = value
        End Set
    End Property

    ''' <summary>
    ''' PJprojektnrDok and PJprojektnrMng are independent of PJprojektnr. The setters neither copy
    ''' one into another nor compare them.
    ''' </summary>
    Public Property PJprojektnrDok() As Long
        Get
            Return mPJprojektnrDok
        End Get
        Set(ByVal value As Long)
            mPJprojektnrDok = value
        End Set
    End Property

    Public Property PJprojektnrMng() As Long
        Get
            Return mPJprojektnrMng
        End Get
        Set(ByVal value As Long)
            mPJprojektnrMng = value
        End Set
    End Property

    ''' <summary>
    ''' PJgrundkosten is Decimal, while PJkostenREvvk, PJkostenRE, PJerloesRE and PJmwstproz further
    ''' down are Double. Arithmetic that mixes them yields Double, and storing such a result back
    ''' here needs CDec under Option Strict On.
    ''' </summary>
    Public Property PJgrundkosten() As Decimal
        Get
            Return mPJgrundkosten
        End Get
        Set(ByVal value As Decimal)
            mPJgrundkosten = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Integer but normalized through Boolean. CBool turns 0 into False and any other
    ''' value into True, and CInt turns True into -1. So writing 1 reads back -1, writing 7 reads
    ''' back -1, and writing 0 reads back 0. Callers should test for nonzero rather than for 1.
    ''' </summary>
    Public Property PJweb() As Integer
        Get
            Return CInt(mPJweb)
        End Get
        Set(ByVal value As Integer)
            mPJweb = CBool(value)
        End Set
    End Property

    ''' <summary>
    ''' PJmandant is cleaned by Replace_Az.
    ''' </summary>
    Public Property PJmandant() As String
        Get
            Return mPJmandant
        End Get
        Set(ByVal value As String)
            mPJmandant = value
        End Set
    End Property

    ''' <summary>
    ''' PJlaufzeitHb and PJlaufzeitHbMon are not kept in step. Setting the Date does not recompute
    ''' the Long, and the reverse holds too.
    ''' </summary>
    Public Property PJlaufzeitHb() As Date
        Get
            Return mPJlaufzeitHb
        End Get
        Set(ByVal value As Date)
            mPJlaufzeitHb = value
        End Set
    End Property

    Public Property PJlaufzeitHbMon() As Long
        Get
            Return mPJlaufzeitHbMon
        End Get
        Set(ByVal value As Long)
            mPJlaufzeitHbMon = value
        End Set
    End Property

    ''' <summary>
    ''' PJwcd is cleaned by Replace_Az. PJland, PJland2 and PJland3 just below are not.
    ''' </summary>
    Public Property PJwcd() As String
        Get
            Return mPJwcd
        End Get
        Set(ByVal value As String)
            mPJwcd = value
        End Set
    End Property

    Public Property PJland() As String
        Get
            Return mPJland
        End Get
        Set(ByVal value As String)
            mPJland = value
        End Set
    End Property

    Public Property PJland2() As String
        Get
            Return mPJland2
        End Get
        Set(ByVal value As String)
            mPJland2 = value
        End Set
    End Property

    Public Property PJland3() As String
        Get
            Return mPJland3
        End Get
        Set(ByVal value As String)
            mPJland3 = value
        End Set
    End Property

    ''' <summary>
    ''' PJvorkalk and PJstamm are plain Long values with no checks.
    ''' </summary>
    Public Property PJvorkalk() As Long
        Get
            Return mPJvorkalk
        End Get
        Set(ByVal value As Long)
            mPJvorkalk = value
        End Set
    End Property

    Public Property PJstamm() As Long
        Get
            Return mPJstamm
        End Get
        Set(ByVal value As Long)
            mPJstamm = value
        End Set
    End Property

    ''' <summary>
    ''' PJrohbau, PJfenster, PJinstall, PJdach and PJfliesen are five Dates stored independently. No
    ''' order is enforced among them or against PJbaubeginn and PJfertigdat.
    ''' </summary>
    Public Property PJrohbau() As Date
        Get
            Return mPJrohbau
        End Get
        Set(ByVal value As Date)
            mPJrohbau = value
        End Set
    End Property

    Public Property PJfenster() As Date
        Get
            Return mPJfenster
        End Get
        Set(ByVal value As Date)
            mPJfenster = value
        End Set
    End Property

    Public Property PJinstall() As Date
        Get
            Return mPJinstall
        End Get
        Set(ByVal value As Date)
            mPJinstall = value
        End Set
    End Property

    Public Property PJdach() As Date
        Get
            Return mPJdach
        End Get
        Set(ByVal value As Date)
            mPJdach = value
        End Set
    End Property

    Public Property PJfliesen() As Date
        Get
            Return mPJfliesen
        End Get
        Set(ByVal value As Date)
            mPJfliesen = value
        End Set
    End Property

    ''' <summary>
    ''' The user texts from PJuserfibu to PJuserMNG are cleaned by Replace_Az. PJmailref, which
    ''' follows them, is not.
    ''' </summary>
    Public Property PJuserfibu() As String
        Get
            Return mPJuserfibu
        End Get
        Set(ByVal value As String)
            mPJuserfibu = value
        End Set
    End Property

    Public Property PJuserfibu2() As String
        Get
            Return mPJuserfibu2
        End Get
        Set(ByVal value As String)
            mPJuserfibu2 = value
        End Set
    End Property

    Public Property PJuserZF() As String
        Get
            Return mPJuserZF
        End Get
        Set(ByVal value As String)
            mPJuserZF = value
        End Set
    End Property

    Public Property PJuserZF2() As String
        Get
            Return mPJuserZF2
        End Get
        Set(ByVal value As String)
            mPJuserZF2 = value
        End Set
    End Property

    Public Property PJsachb() As String
        Get
            Return mPJsachb
        End Get
        Set(ByVal value As String)
            mPJsachb = value
        End Set
    End Property

    Public Property PJuserMNG() As String
        Get
            Return mPJuserMNG
        End Get
        Set(ByVal value As String)
            mPJuserMNG = value
        End Set
    End Property

    Public Property PJmailref() As String
        Get
            Return mPJmailref
        End Get
        Set(ByVal value As String)
            mPJmailref = value
        End Set
    End Property

    ''' <summary>
    ''' PJvbkEN, PJvbkAN and PJvbkSF are cleaned by Replace_Az.
    ''' </summary>
    Public Property PJvbkEN() As String
        Get
            Return mPJvbkEN
        End Get
        Set(ByVal value As String)
            mPJvbkEN = value
        End Set
    End Property

    Public Property PJvbkAN() As String
        Get
            Return mPJvbkAN
        End Get
        Set(ByVal value As String)
            mPJvbkAN = value
        End Set
    End Property

    Public Property PJvbkSF() As String
        Get
            Return mPJvbkSF
        End Get
        Set(ByVal value As String)
            mPJvbkSF = value
        End Set
    End Property

    ''' <summary>
    ''' PJrekreis, PJvksperre, PJprsperre, PJlagen and PJlogo are Strings that Replace_Az leaves
    ''' alone. Any double quote written to them is kept.
    ''' </summary>
    Public Property PJrekreis() As String
        Get
            Return mPJrekreis
        End Get
        Set(ByVal value As String)
            mPJrekreis = value
        End Set
    End Property

    Public Property PJvksperre() As String
        Get
            Return mPJvksperre
        End Get
        Set(ByVal value As String)
            mPJvksperre = value
        End Set
    End Property

    Public Property PJprsperre() As String
        Get
            Return mPJprsperre
        End Get
        Set(ByVal value As String)
            mPJprsperre = value
        End Set
    End Property

    Public Property PJlagen() As String
        Get
            Return mPJlagen
        End Get
        Set(ByVal value As String)
            mPJlagen = value
        End Set
    End Property

    Public Property PJlogo() As String
        Get
            Return mPJlogo
        End Get
        Set(ByVal value As String)
            mPJlogo = value
        End Set
    End Property

    ''' <summary>
    ''' PJkvkreg is a plain Decimal with no range check.
    ''' </summary>
    Public Property PJkvkreg() As Decimal
        Get
            Return mPJkvkreg
        End Get
        Set(ByVal value As Decimal)
            mPJkvkreg = value
        End Set
    End Property

    ''' <summary>
    ''' PJloek is held as text and is cleaned by Replace_Az like the other listed Strings.
    ''' </summary>
    Public Property PJloek() As String
        Get
            Return mPJloek
        End Get
        Set(ByVal value As String)
            mPJloek = value
        End Set
    End Property

    ''' <summary>
    ''' PJaeda, PJaeuser, PJerda and PJeruser change only when a caller writes them; no setter here
    ''' stamps a time or a user. Of the four, Replace_Az cleans only the two String ones.
    ''' </summary>
    Public Property PJaeda() As Date
        Get
            Return mPJaeda
        End Get
        Set(ByVal value As Date)
            mPJaeda = value
        End Set
    End Property

    Public Property PJaeuser() As String
        Get
            Return mPJaeuser
        End Get
        Set(ByVal value As String)
            mPJaeuser = value
        End Set
    End Property

    Public Property PJerda() As Date
        Get
            Return mPJerda
        End Get
        Set(ByVal value As Date)
            mPJerda = value
        End Set
    End Property

    Public Property PJeruser() As String
        Get
            Return mPJeruser
        End Get
        Set(ByVal value As String)
            mPJeruser = value
        End Set
    End Property

    ''' <summary>
    ''' The Double properties use binary floating point. For example, 0.1 + 0.2 is not exactly 0.3
    ''' here, whereas the same sum in the Decimal properties is exact.
    ''' </summary>
    Public Property PJkostenREvvk() As Double
        Get
            Return mPJkostenREvvk
        End Get
        Set(ByVal value As Double)
            mPJkostenREvvk = value
        End Set
    End Property

    ''' <summary>
    ''' The getter and setter use mPJkostenre. VB identifiers are case-insensitive, so this is the
    ''' same field as one spelled mPJkostenRE.
    ''' </summary>
    Public Property PJkostenRE() As Double
        Get
            Return mPJkostenre
        End Get
        Set(ByVal value As Double)
            mPJkostenre = value
        End Set
    End Property

    Public Property PJerloesRE() As Double
        Get
            Return mPJerloesRE
        End Get
        Set(ByVal value As Double)
            mPJerloesRE = value
        End Set
    End Property

    ''' <summary>
    ''' PJmwstproz is stored as given, with no scaling or bound.
    ''' </summary>
    Public Property PJmwstproz() As Double
        Get
            Return mPJmwstproz
        End Get
        Set(ByVal value As Double)
            mPJmwstproz = value
        End Set
    End Property
#End Region

End Class
