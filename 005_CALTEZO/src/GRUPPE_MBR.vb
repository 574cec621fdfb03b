''' <summary>
''' One member of a group (table GRUPPE_MBR, keyed by GRMhgruppe, GRMprojektnr, GRMgruppe and
''' GRMadnr), with fields of the address, its company, the group and the project, as GRUPPE_MBRListe
''' reads it. Its callers only fill and read the properties.
''' </summary>
Public Class GRUPPE_MBR
    ''' <summary>
    ''' Fields whose names start with mGRM hold the columns of GRUPPE_MBR itself, and fields
    ''' starting with m_ hold the values that arrive with the member from the other tables; each
    ''' field has exactly one property below that reads and writes it with no check or conversion.
    ''' </summary>
    Private mGRMhgruppe As String
    Private mGRMprojektnr As Long
    Private mGRMgruppe As String
    ''' <summary>
    ''' mGRMadnr is a Long and starts at 0, so an object whose address number was never set reads
    ''' back 0; the class cannot tell an unset number from a real 0.
    ''' </summary>
    Private mGRMadnr As Long
    ''' <summary>
    ''' String fields start as Nothing, not as an empty string, until a setter runs; code that
    ''' compares, trims or joins GRMzusendekez or any other String property of a fresh object must
    ''' allow for Nothing.
    ''' </summary>
    Private mGRMzusendekez As String
    ''' <summary>
    ''' mGRMnomail and m_ADnomail are two separate Boolean flags, one from the membership row and
    ''' one from the address; both start False, and setting one never changes the other.
    ''' </summary>
    Private mGRMnomail As Boolean
    Private mGRMloek As String
    ''' <summary>
    ''' Both Date fields start at Date.MinValue (1 January of year 1), because a Date cannot hold
    ''' Nothing; code that shows or writes back GRMaeda or GRMerda should treat that value as unset.
    ''' </summary>
    Private mGRMaeda As Date
    Private mGRMaeuser As String
    Private mGRMerda As Date
    Private mGRMeruser As String
    ''' <summary>
    ''' Changing any of the m_ fields from here on changes only the value held in this object;
    ''' nothing here passes the change on to the address, group or project it came from.
    ''' </summary>
    Private m_ADadtype As String
    Private m_ADsube As String
    Private m_ADfunktion As String
    Private m_ADanrede As String
    Private m_ADtitel As String
    Private m_ADvnf2 As String
    Private m_ADznf1 As String
    Private m_ADtelp As String
    Private m_ADfaxp As String
    Private m_ADtelf As String
    Private m_ADfaxf As String
    Private m_ADmobil1 As String
    Private m_ADmobil2 As String
    Private m_ADemail As String
    Private m_ADnomail As Boolean
    ''' <summary>
    ''' m_ADfadnr is a Long like mGRMadnr and also reads 0 when it was never filled.
    ''' </summary>
    Private m_ADfadnr As Long
    Private m_ADzustaendig As String
    Private m_ADbemerkung As String
    Private m_ADstrasse As String
    Private m_ADland As String
    Private m_ADplz As String
    Private m_ADort As String
    ''' <summary>
    ''' m_ADsubeF is kept apart from m_ADsube; neither is derived from the other here, so each must
    ''' be filled on its own.
    ''' </summary>
    Private m_ADsubeF As String
    Private m_GRPbezeichnung As String
    Private m_GRPauto As String
    Private m_PJname As String
    Private m_PJkurzzeichen As String
    ''' <summary>
    ''' m_Lib is the only Decimal in the class; it starts at 0 and keeps whatever scale it is given,
    ''' with no rounding on assignment.
    ''' </summary>
    Private m_Lib As Decimal

#Region "Eigenschaften"
    ''' <summary>
    ''' GRMhgruppe is the first of the four key properties; their setters accept any value, so
    ''' nothing here stops two objects from holding the same key or a key from changing after it was
    ''' read.
    ''' </summary>
    Public Property GRMhgruppe() As String
        Get
            Return mGRMhgruppe
        End Get
        Set(ByVal Value As String)
            mGRMhgruppe = Value
        End Set
    End Property
    ''' <summary>
    ''' GRMprojektnr is a key part stored as a Long, so a value of 0 may also mean it was never set.
    ''' </summary>
    Public Property GRMprojektnr() As Long
        Get
            Return mGRMprojektnr
        End Get
        Set(ByVal Value As Long)
            mGRMprojektnr = Value
        End Set
    End Property
    Public Property GRMgruppe() As String
        Get
            Return mGRMgruppe
        End Get
        Set(ByVal Value As String)
            mGRMgruppe = Value
        End Set
    End Property
    Public Property GRMadnr() As Long
        Get
            Return mGRMadnr
        End Get
        Set(ByVal Value As Long)
            mGRMadnr = Value
        End Set
    End Property
    Public Property GRMzusendekez() As String
        Get
            Return mGRMzusendekez
        End Get
        Set(ByVal Value As String)
            mGRMzusendekez = Value
        End Set
    End Property
    Public Property GRMnomail() As Boolean
        Get
            Return mGRMnomail
        End Get
        Set(ByVal Value As Boolean)
            mGRMnomail = Value
        End Set
    End Property
    Public Property GRMloek() As String
        Get
            Return mGRMloek
        End Get
        Set(ByVal Value As String)
            mGRMloek = Value
        End Set
    End Property
    Public Property GRMaeda() As Date
        Get
            Return mGRMaeda
        End Get
        Set(ByVal Value As Date)
            mGRMaeda = Value
        End Set
    End Property
    Public Property GRMaeuser() As String
        Get
            Return mGRMaeuser
        End Get
        Set(ByVal Value As String)
            mGRMaeuser = Value
        End Set
    End Property
    Public Property GRMerda() As Date
        Get
            Return mGRMerda
        End Get
        Set(ByVal Value As Date)
            mGRMerda = Value
        End Set
    End Property
    Public Property GRMeruser() As String
        Get
            Return mGRMeruser
        End Get
        Set(ByVal Value As String)
            mGRMeruser = Value
        End Set
    End Property
    ''' <summary>
    ''' Properties for values from other tables begin with an underscore that matches their m_
    ''' backing field, which keeps them apart from the GRM properties of the table itself.
    ''' </summary>
    Public Property _ADadtype() As String
        Get
            Return m_ADadtype
        End Get
        Set(ByVal Value As String)
            m_ADadtype = Value
        End Set
    End Property
    Public Property _ADsube() As String
        Get
            Return m_ADsube
        End Get
        Set(ByVal Value As String)
            m_ADsube = Value
        End Set
    End Property
    Public Property _ADfunktion() As String
        Get
            Return m_ADfunktion
        End Get
        Set(ByVal Value As String)
            m_ADfunktion = Value
        End Set
    End Property
    Public Property _ADanrede() As String
        Get
            Return m_ADanrede
        End Get
        Set(ByVal Value As String)
            m_ADanrede = Value
        End Set
    End Property
    Public Property _ADtitel() As String
        Get
            Return m_ADtitel
        End Get
        Set(ByVal Value As String)
            m_ADtitel = Value
        End Set
    End Property
    Public Property _ADvnf2() As String
        Get
            Return m_ADvnf2
        End Get
        Set(ByVal Value As String)
            m_ADvnf2 = Value
        End Set
    End Property
    Public Property _ADznf1() As String
        Get
            Return m_ADznf1
        End Get
        Set(ByVal Value As String)
            m_ADznf1 = Value
        End Set
    End Property
    Public Property _ADtelp() As String
        Get
            Return m_ADtelp
        End Get
        Set(ByVal Value As String)
            m_ADtelp = Value
        End Set
    End Property
    Public Property _ADfaxp() As String
        Get
            Return m_ADfaxp
        End Get
        Set(ByVal Value As String)
            m_ADfaxp = Value
        End Set
    End Property
    Public Property _ADtelf() As String
        Get
            Return m_ADtelf
        End Get
        Set(ByVal Value As String)
            m_ADtelf = Value
        End Set
    End Property
    Public Property _ADfaxf() As String
        Get
            Return m_ADfaxf
        End Get
        Set(ByVal Value As String)
            m_ADfaxf = Value
        End Set
    End Property
    Public Property _ADmobil1() As String
        Get
            Return m_ADmobil1
        End Get
        Set(ByVal Value As String)
            m_ADmobil1 = Value
        End Set
    End Property
    Public Property _ADmobil2() As String
        Get
            Return m_ADmobil2
        End Get
        Set(ByVal Value As String)
            m_ADmobil2 = Value
        End Set
    End Property
    Public Property _ADemail() As String
        Get
            Return m_ADemail
        End Get
        Set(ByVal Value As String)
            m_ADemail = Value
        End Set
    End Property
    Public Property _ADnomail() As Boolean
        Get
            Return m_ADnomail
        End Get
        Set(ByVal Value As Boolean)
            m_ADnomail = Value
        End Set
    End Property
    ''' <summary>
    ''' _ADfadnr is stored as a plain Long; nothing here checks it against any other number in this
    ''' object.
    ''' </summary>
    Public Property _ADfadnr() As Long
        Get
            Return m_ADfadnr
        End Get
        Set(ByVal Value As Long)
            m_ADfadnr = Value
        End Set
    End Property
    Public Property _ADzustaendig() As String
        Get
            Return m_ADzustaendig
        End Get
        Set(ByVal Value As String)
            m_ADzustaendig = Value
        End Set
    End Property
    Public Property _ADbemerkung() As String
        Get
            Return m_ADbemerkung
        End Get
        Set(ByVal Value As String)
            m_ADbemerkung = Value
        End Set
    End Property
    Public Property _ADstrasse() As String
        Get
            Return m_ADstrasse
        End Get
        Set(ByVal Value As String)
            m_ADstrasse = Value
        End Set
    End Property
    Public Property _ADland() As String
        Get
            Return m_ADland
        End Get
        Set(ByVal Value As String)
            m_ADland = Value
        End Set
    End Property
    Public Property _ADplz() As String
        Get
            Return m_ADplz
        End Get
        Set(ByVal Value As String)
            m_ADplz = Value
        End Set
    End Property
    Public Property _ADort() As String
        Get
            Return m_ADort
        End Get
        Set(ByVal Value As String)
            m_ADort = Value
        End Set
    End Property
    Public Property _ADsubeF() As String
        Get
            Return m_ADsubeF
        End Get
        Set(ByVal Value As String)
            m_ADsubeF = Value
        End Set
    End Property
    Public Property _GRPbezeichnung() As String
        Get
            Return m_GRPbezeichnung
        End Get
        Set(ByVal Value As String)
            m_GRPbezeichnung = Value
        End Set
    End Property
    Public Property _GRPauto() As String
        Get
            Return m_GRPauto
        End Get
        Set(ByVal Value As String)
            m_GRPauto = Value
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
    ''' <summary>
    ''' _Lib stores the Decimal exactly as given, so any rounding or scale must come from the code
    ''' that fills it.
    ''' </summary>
    Public Property _Lib() As Decimal
        Get
            Return m_Lib
        End Get
        Set(ByVal Value As Decimal)
            m_Lib = Value
        End Set
    End Property
#End Region

End Class
