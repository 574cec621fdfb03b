''' <summary>
''' One activity of a business case template (table GFALL_VORLAGE_AKT, keyed by GVAgfvorlagenr plus
''' GVApos), as GFALL_VORLAGE_AKTListe reads it. Its callers only fill and read the properties.
''' </summary>
Public Class GFALL_VORLAGE_AKT
    ''' <summary>
    ''' GVAgfvorlagenr and GVApos are both Longs and together form the key. The class does not check
    ''' that they are set, so an unset instance reports template 0, position 0.
    ''' </summary>
    Private mGVAgfvorlagenr As Long
    Private mGVApos As Long
    Private mGVAbezeichnung As String
    Private mGVAart As String
    Private mGVAvorlagedok As String
    ''' <summary>
    ''' GVAsubdir_dokabl and GVAvorlagedok are stored exactly as set, with no path separator added
    ''' or removed here.
    ''' </summary>
    Private mGVAsubdir_dokabl As String
    Private mGVApgm As String
    ''' <summary>
    ''' GVAjournal is an Integer, unlike the Boolean GVLjournal in GFALL_VORLAGE. When a Boolean is
    ''' converted to Integer in VB, True gives -1 and False gives 0.
    ''' </summary>
    Private mGVAjournal As Integer
    Private mGVAloek As String
    Private mGVAaeda As Date
    Private mGVAaeuser As String
    Private mGVAerda As Date
    Private mGVAeruser As String

#Region "Eigenschaften"
    ''' <summary>
    ''' Each property passes its value straight to or from its field with no checks, so callers must
    ''' keep any range or format rule.
    ''' </summary>
    Public Property GVAgfvorlagenr() As Long
        Get
            Return mGVAgfvorlagenr
        End Get
        Set(ByVal Value As Long)
            mGVAgfvorlagenr = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing here keeps positions unique or contiguous within a template, so two objects may
    ''' share the same GVAgfvorlagenr and GVApos.
    ''' </summary>
    Public Property GVApos() As Long
        Get
            Return mGVApos
        End Get
        Set(ByVal Value As Long)
            mGVApos = Value
        End Set
    End Property
    Public Property GVAbezeichnung() As String
        Get
            Return mGVAbezeichnung
        End Get
        Set(ByVal Value As String)
            mGVAbezeichnung = Value
        End Set
    End Property
    Public Property GVAart() As String
        Get
            Return mGVAart
        End Get
        Set(ByVal Value As String)
            mGVAart = Value
        End Set
    End Property
    Public Property GVAvorlagedok() As String
        Get
            Return mGVAvorlagedok
        End Get
        Set(ByVal Value As String)
            mGVAvorlagedok = Value
        End Set
    End Property
    Public Property GVAsubdir_dokabl() As String
        Get
            Return mGVAsubdir_dokabl
        End Get
        Set(ByVal Value As String)
            mGVAsubdir_dokabl = Value
        End Set
    End Property
    Public Property GVApgm() As String
        Get
            Return mGVApgm
        End Get
        Set(ByVal Value As String)
            mGVApgm = Value
        End Set
    End Property
    Public Property GVAjournal() As Integer
        Get
            Return mGVAjournal
        End Get
        Set(ByVal Value As Integer)
            mGVAjournal = Value
        End Set
    End Property
    Public Property GVAloek() As String
        Get
            Return mGVAloek
        End Get
        Set(ByVal Value As String)
            mGVAloek = Value
        End Set
    End Property
    Public Property GVAaeda() As Date
        Get
            Return mGVAaeda
        End Get
        Set(ByVal Value As Date)
            mGVAaeda = Value
        End Set
    End Property
    Public Property GVAaeuser() As String
        Get
            Return mGVAaeuser
        End Get
        Set(ByVal Value As String)
            mGVAaeuser = Value
        End Set
    End Property
    Public Property GVAerda() As Date
        Get
            Return mGVAerda
        End Get
        Set(ByVal Value As Date)
            mGVAerda = Value
        End Set
    End Property
    ''' <summary>
    ''' GVAeruser closes the properties. Date fields such as GVAerda default to Date.MinValue and
    ''' String fields to Nothing until a caller sets them.
    ''' </summary>
    Public Property GVAeruser() As String
        Get
            Return mGVAeruser
        End Get
        Set(ByVal Value As String)
            mGVAeruser = Value
        End Set
    End Property
#End Region

End Class
