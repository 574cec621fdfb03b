''' <summary>
''' One bank statement line (table KONTOAZ, keyed by KTAid), with fields of the matched invoice,
''' contract and project, as KONTOAZListe reads it. Its callers only fill and read the properties.
''' </summary>
Public Class KONTOAZ
    ''' <summary>
    ''' mKTAid is the only key field and, unlike the numeric references, a String; it starts as
    ''' Nothing, and its setter neither trims nor checks the value.
    ''' </summary>
    Private mKTAid As String
    ''' <summary>
    ''' mKTAdatum and mKTAvaluta are separate Date fields, each starting at Date.MinValue until set;
    ''' nothing here relates one to the other.
    ''' </summary>
    Private mKTAdatum As Date
    ''' <summary>
    ''' The two IBAN strings are stored as given, with no check of format, length or check digits.
    ''' </summary>
    Private mKTAibanCrd As String
    Private mKTAibanDbt As String
    Private mKTAnameDbt As String
    Private mKTAvaluta As Date
    ''' <summary>
    ''' mKTAbetrag is a Decimal, so an amount such as 12.30 keeps its two places exactly, and its
    ''' sign is stored as given.
    ''' </summary>
    Private mKTAbetrag As Decimal
    Private mKTAtext As String
    ''' <summary>
    ''' The four Long references start at 0, so a 0 in KTAarechnungsnr, KTAzahlungsnr,
    ''' KTAmvertragsnr or KTAmvzposnr may mean the value was never set; the class cannot tell that
    ''' apart from a real 0.
    ''' </summary>
    Private mKTAarechnungsnr As Long
    Private mKTAzahlungsnr As Long
    Private mKTAmvertragsnr As Long
    Private mKTAmvzposnr As Long
    ''' <summary>
    ''' mKTAoffen is a String that starts as Nothing; the class gives none of its values a meaning.
    ''' </summary>
    Private mKTAoffen As String
    Private mKTAaeda As Date
    Private mKTAaeuser As String
    Private mKTAerda As Date
    Private mKTAeruser As String
    ''' <summary>
    ''' From here on the m_ fields are independent copies, so setting KTAarechnungsnr does not
    ''' update _ARKbelegnummer, _ARKdatum or _ARKbetrag, and the caller must keep them consistent.
    ''' </summary>
    Private m_ARKbelegnummer As String
    Private m_ARKdatum As Date
    ''' <summary>
    ''' m_ARKbetrag and mKTAbetrag are both Decimal but unrelated here; any comparison between the
    ''' line amount and the invoice amount happens outside this class.
    ''' </summary>
    Private m_ARKbetrag As Decimal
    Private m_KVKtops As String
    Private m_AD1sube As String
    Private m_AD2sube As String
    ''' <summary>
    ''' m_ZLGsumme and m_ZLGsummeM are two separate sums with no link computed between them, and
    ''' each keeps exactly what its setter was given.
    ''' </summary>
    Private m_ZLGsumme As Decimal
    Private m_ZLGsummeM As Decimal
    ''' <summary>
    ''' m_PJprojektnr is a Long that reads 0 when unset, like the reference numbers above.
    ''' </summary>
    Private m_PJprojektnr As Long
    Private m_PJname As String
    Private m_PJkurzzeichen As String
    Private m_PJbereich As String
    Private m_PJland As String

#Region "Eigenschaften"
    ''' <summary>
    ''' KTAid is the key of the line, and changing it on a loaded object changes which record the
    ''' object stands for.
    ''' </summary>
    Public Property KTAid() As String
        Get
            Return mKTAid
        End Get
        Set(ByVal Value As String)
            mKTAid = Value
        End Set
    End Property
    Public Property KTAdatum() As Date
        Get
            Return mKTAdatum
        End Get
        Set(ByVal Value As Date)
            mKTAdatum = Value
        End Set
    End Property
    Public Property KTAibanCrd() As String
        Get
            Return mKTAibanCrd
        End Get
        Set(ByVal Value As String)
            mKTAibanCrd = Value
        End Set
    End Property
    Public Property KTAibanDbt() As String
        Get
            Return mKTAibanDbt
        End Get
        Set(ByVal Value As String)
            mKTAibanDbt = Value
        End Set
    End Property
    Public Property KTAnameDbt() As String
        Get
            Return mKTAnameDbt
        End Get
        Set(ByVal Value As String)
            mKTAnameDbt = Value
        End Set
    End Property
    Public Property KTAvaluta() As Date
        Get
            Return mKTAvaluta
        End Get
        Set(ByVal Value As Date)
            mKTAvaluta = Value
        End Set
    End Property
    Public Property KTAbetrag() As Decimal
        Get
            Return mKTAbetrag
        End Get
        Set(ByVal Value As Decimal)
            mKTAbetrag = Value
        End Set
    End Property
    Public Property KTAtext() As String
        Get
            Return mKTAtext
        End Get
        Set(ByVal Value As String)
            mKTAtext = Value
        End Set
    End Property
    Public Property KTAarechnungsnr() As Long
        Get
            Return mKTAarechnungsnr
        End Get
        Set(ByVal Value As Long)
            mKTAarechnungsnr = Value
        End Set
    End Property
    Public Property KTAzahlungsnr() As Long
        Get
            Return mKTAzahlungsnr
        End Get
        Set(ByVal Value As Long)
            mKTAzahlungsnr = Value
        End Set
    End Property
    Public Property KTAmvertragsnr() As Long
        Get
            Return mKTAmvertragsnr
        End Get
        Set(ByVal Value As Long)
            mKTAmvertragsnr = Value
        End Set
    End Property
    Public Property KTAmvzposnr() As Long
        Get
            Return mKTAmvzposnr
        End Get
        Set(ByVal Value As Long)
            mKTAmvzposnr = Value
        End Set
    End Property
    Public Property KTAoffen() As String
        Get
            Return mKTAoffen
        End Get
        Set(ByVal Value As String)
            mKTAoffen = Value
        End Set
    End Property
    Public Property KTAaeda() As Date
        Get
            Return mKTAaeda
        End Get
        Set(ByVal Value As Date)
            mKTAaeda = Value
        End Set
    End Property
    Public Property KTAaeuser() As String
        Get
            Return mKTAaeuser
        End Get
        Set(ByVal Value As String)
            mKTAaeuser = Value
        End Set
    End Property
    Public Property KTAerda() As Date
        Get
            Return mKTAerda
        End Get
        Set(ByVal Value As Date)
            mKTAerda = Value
        End Set
    End Property
    Public Property KTAeruser() As String
        Get
            Return mKTAeruser
        End Get
        Set(ByVal Value As String)
            mKTAeruser = Value
        End Set
    End Property
    ''' <summary>
    ''' The underscore properties from here on read and write the values from the other tables and
    ''' match their m_ backing fields one to one.
    ''' </summary>
    Public Property _ARKbelegnummer() As String
        Get
            Return m_ARKbelegnummer
        End Get
        Set(ByVal Value As String)
            m_ARKbelegnummer = Value
        End Set
    End Property
    Public Property _ARKdatum() As Date
        Get
            Return m_ARKdatum
        End Get
        Set(ByVal Value As Date)
            m_ARKdatum = Value
        End Set
    End Property
    Public Property _ARKbetrag() As Decimal
        Get
            Return m_ARKbetrag
        End Get
        Set(ByVal Value As Decimal)
            m_ARKbetrag = Value
        End Set
    End Property
    Public Property _KVKtops() As String
        Get
            Return m_KVKtops
        End Get
        Set(ByVal Value As String)
            m_KVKtops = Value
        End Set
    End Property
    Public Property _AD1sube() As String
        Get
            Return m_AD1sube
        End Get
        Set(ByVal Value As String)
            m_AD1sube = Value
        End Set
    End Property
    Public Property _AD2sube() As String
        Get
            Return m_AD2sube
        End Get
        Set(ByVal Value As String)
            m_AD2sube = Value
        End Set
    End Property
    Public Property _ZLGsumme() As Decimal
        Get
            Return m_ZLGsumme
        End Get
        Set(ByVal Value As Decimal)
            m_ZLGsumme = Value
        End Set
    End Property
    Public Property _ZLGsummeM() As Decimal
        Get
            Return m_ZLGsummeM
        End Get
        Set(ByVal Value As Decimal)
            m_ZLGsummeM = Value
        End Set
    End Property
    Public Property _PJprojektnr() As Long
        Get
            Return m_PJprojektnr
        End Get
        Set(ByVal Value As Long)
            m_PJprojektnr = Value
        End Set
    End Property
    Public Property _PJname() As String
        Get
            Return m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property
    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property
    Public Property _PJbereich() As String
        Get
            Return m_PJbereich
        End Get
        Set(ByVal Value As String)
            m_PJbereich = Value
        End Set
    End Property
    ''' <summary>
    ''' _PJland, like the other project fields, is only as current as the moment the object was
    ''' filled; nothing here refreshes it.
    ''' </summary>
    Public Property _PJland() As String
        Get
            Return m_PJland
        End Get
        Set(ByVal Value As String)
            m_PJland = Value
        End Set
    End Property
#End Region

End Class
