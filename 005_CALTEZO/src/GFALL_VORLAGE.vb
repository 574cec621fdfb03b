''' <summary>
''' One business case template (table GFALL_VORLAGE, keyed by GVLgfvorlagenr), with fields of its
''' activity and of the project, as GFALL_VORLAGEListe reads it. Its callers only fill and read the
''' properties.
''' </summary>
Public Class GFALL_VORLAGE
    ''' <summary>
    ''' GVLgfvorlagenr is a Long, so an unset instance reports template number 0. The class never
    ''' checks that the number is positive or unique.
    ''' </summary>
    Private mGVLgfvorlagenr As Long
    Private mGVLsort As String
    Private mGVLbezeichnung As String
    Private mGVLbemerkung As String
    ''' <summary>
    ''' Boolean fields start at False, so GVLjournal and GVLkzprog read as False until a caller sets
    ''' them.
    ''' </summary>
    Private mGVLjournal As Boolean
    ''' <summary>
    ''' GVLwvtage is a Long with no range check, so zero or negative values are stored as given.
    ''' </summary>
    Private mGVLwvtage As Long
    Private mGVLkzprog As Boolean
    Private mGVLkategorie As String
    Private mGVLbereich As String
    Private mGVLprojektnr As Long
    Private mGVLloek As String
    ''' <summary>
    ''' As with every Date field here, an unset GVLaeda or GVLerda holds Date.MinValue rather than
    ''' Nothing.
    ''' </summary>
    Private mGVLaeda As Date
    Private mGVLaeuser As String
    Private mGVLerda As Date
    Private mGVLeruser As String
    ''' <summary>
    ''' The m_-prefixed fields back the underscore-prefixed properties. They are filled
    ''' independently of GVLgfvorlagenr and GVLprojektnr, so changing those numbers leaves the
    ''' activity and project values stale until a caller sets them again.
    ''' </summary>
    Private m_GVAart As String
    Private m_GVAvorlagedok As String
    Private m_PJname As String
    Private m_PJkurzzeichen As String

#Region "Eigenschaften"
    ''' <summary>
    ''' Each property only returns or stores its field, with no validation, trimming or
    ''' notification. All rules on these values are kept by the code that fills and saves them.
    ''' </summary>
    Public Property GVLgfvorlagenr() As Long
        Get
            Return mGVLgfvorlagenr
        End Get
        Set(ByVal Value As Long)
            mGVLgfvorlagenr = Value
        End Set
    End Property
    Public Property GVLsort() As String
        Get
            Return mGVLsort
        End Get
        Set(ByVal Value As String)
            mGVLsort = Value
        End Set
    End Property
    Public Property GVLbezeichnung() As String
        Get
            Return mGVLbezeichnung
        End Get
        Set(ByVal Value As String)
            mGVLbezeichnung = Value
        End Set
    End Property
    Public Property GVLbemerkung() As String
        Get
            Return mGVLbemerkung
        End Get
        Set(ByVal Value As String)
            mGVLbemerkung = Value
        End Set
    End Property
    Public Property GVLjournal() As Boolean
        Get
            Return mGVLjournal
        End Get
        Set(ByVal Value As Boolean)
            mGVLjournal = Value
        End Set
    End Property
    Public Property GVLwvtage() As Long
        Get
            Return mGVLwvtage
        End Get
        Set(ByVal Value As Long)
            mGVLwvtage = Value
        End Set
    End Property
    Public Property GVLkzprog() As Boolean
        Get
            Return mGVLkzprog
        End Get
        Set(ByVal Value As Boolean)
            mGVLkzprog = Value
        End Set
    End Property
    Public Property GVLkategorie() As String
        Get
            Return mGVLkategorie
        End Get
        Set(ByVal Value As String)
            mGVLkategorie = Value
        End Set
    End Property
    Public Property GVLbereich() As String
        Get
            Return mGVLbereich
        End Get
        Set(ByVal Value As String)
            mGVLbereich = Value
        End Set
    End Property
    Public Property GVLprojektnr() As Long
        Get
            Return mGVLprojektnr
        End Get
        Set(ByVal Value As Long)
            mGVLprojektnr = Value
        End Set
    End Property
    Public Property GVLloek() As String
        Get
            Return mGVLloek
        End Get
        Set(ByVal Value As String)
            mGVLloek = Value
        End Set
    End Property
    Public Property GVLaeda() As Date
        Get
            Return mGVLaeda
        End Get
        Set(ByVal Value As Date)
            mGVLaeda = Value
        End Set
    End Property
    Public Property GVLaeuser() As String
        Get
            Return mGVLaeuser
        End Get
        Set(ByVal Value As String)
            mGVLaeuser = Value
        End Set
    End Property
    Public Property GVLerda() As Date
        Get
            Return mGVLerda
        End Get
        Set(ByVal Value As Date)
            mGVLerda = Value
        End Set
    End Property
    Public Property GVLeruser() As String
        Get
            Return mGVLeruser
        End Get
        Set(ByVal Value As String)
            mGVLeruser = Value
        End Set
    End Property
    ''' <summary>
    ''' _GVAart and _GVAvorlagedok are Strings on this class, while GFALL_VORLAGE_AKT holds its own
    ''' GVAart and GVAvorlagedok. Copying between the two classes is left to callers, and nothing
    ''' keeps them in step.
    ''' </summary>
    Public Property _GVAart() As String
        Get
            Return m_GVAart
        End Get
        Set(ByVal Value As String)
            m_GVAart = Value
        End Set
    End Property
    Public Property _GVAvorlagedok() As String
        Get
            Return m_GVAvorlagedok
        End Get
        Set(ByVal Value As String)
            m_GVAvorlagedok = Value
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
    ''' <summary>
    ''' _PJkurzzeichen is the last property. The class defines no constructor, so every field starts
    ''' at its type default (Nothing, 0, False or Date.MinValue) until it is set.
    ''' </summary>
    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property
#End Region

End Class
