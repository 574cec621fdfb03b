''' <summary>
''' One position of a project's plan (table PROJEKTPLAN, keyed by PJPprojektnr plus PJPposnr), as
''' PROJEKTPLANListe reads it. Its callers only fill and read the properties.
''' </summary>
Public Class PROJEKTPLAN
    ''' <summary>
    ''' Together with mPJPposnr this forms the key named in the summary. As Long fields, both start
    ''' at 0 until set, so a new object holds key 0/0.
    ''' </summary>
    Private mPJPprojektnr As Long
    ''' <summary>
    ''' This field has the same type and name stem as PPKprojplan in PROJEKTPLAN_VORLAGE and
    ''' PPPprojplan in PROJEKTPLAN_VORLAGE_POS. Like every String field here, it is Nothing until
    ''' set.
    ''' </summary>
    Private mPJPprojplan As String
    Private mPJPposnr As Long
    Private mPJPbezeichnung As String
    ''' <summary>
    ''' Two week numbers, PJPplanwoche and PJPwoche, are kept side by side here, while a template
    ''' position carries only PPPwoche.
    ''' </summary>
    Private mPJPplanwoche As Long
    Private mPJPwoche As Long
    ''' <summary>
    ''' The amounts from here down to mPJPverkauft are Decimal. The template fields of the same
    ''' stems (PPPgkproz and so on) are Double and carry proz in their names.
    ''' </summary>
    Private mPJPgk As Decimal
    Private mPJPek As Decimal
    Private mPJPbk As Decimal
    Private mPJPnk As Decimal
    Private mPJPvtk As Decimal
    Private mPJPvwk As Decimal
    Private mPJPfk As Decimal
    Private mPJPso As Decimal
    Private mPJPverkauft As Decimal
    ''' <summary>
    ''' Nothing in this class limits this text. Update_PROJEKT forces PJloek to "*" or a blank
    ''' before writing, but no such step happens here.
    ''' </summary>
    Private mPJPloek As String
    ''' <summary>
    ''' Until a value is assigned, each Date field holds Date.MinValue, so an unset date is not
    ''' empty but that minimum.
    ''' </summary>
    Private mPJPaeda As Date
    Private mPJPaeuser As String
    Private mPJPerda As Date
    Private mPJPeruser As String

#Region "Eigenschaften"
    ''' <summary>
    ''' Every property below passes straight through to its field without checks, so any value is
    ''' stored as given, including Nothing, 0 or a negative number.
    ''' </summary>
    Public Property PJPprojektnr() As Long
        Get
            Return mPJPprojektnr
        End Get
        Set(ByVal Value As Long)
            mPJPprojektnr = Value
        End Set
    End Property
    Public Property PJPprojplan() As String
        Get
            Return mPJPprojplan
        End Get
        Set(ByVal Value As String)
            mPJPprojplan = Value
        End Set
    End Property
    Public Property PJPposnr() As Long
        Get
            Return mPJPposnr
        End Get
        Set(ByVal Value As Long)
            mPJPposnr = Value
        End Set
    End Property
    Public Property PJPbezeichnung() As String
        Get
            Return mPJPbezeichnung
        End Get
        Set(ByVal Value As String)
            mPJPbezeichnung = Value
        End Set
    End Property
    Public Property PJPplanwoche() As Long
        Get
            Return mPJPplanwoche
        End Get
        Set(ByVal Value As Long)
            mPJPplanwoche = Value
        End Set
    End Property
    Public Property PJPwoche() As Long
        Get
            Return mPJPwoche
        End Get
        Set(ByVal Value As Long)
            mPJPwoche = Value
        End Set
    End Property
    Public Property PJPgk() As Decimal
        Get
            Return mPJPgk
        End Get
        Set(ByVal Value As Decimal)
            mPJPgk = Value
        End Set
    End Property
    Public Property PJPek() As Decimal
        Get
            Return mPJPek
        End Get
        Set(ByVal Value As Decimal)
            mPJPek = Value
        End Set
    End Property
    Public Property PJPbk() As Decimal
        Get
            Return mPJPbk
        End Get
        Set(ByVal Value As Decimal)
            mPJPbk = Value
        End Set
    End Property
    Public Property PJPnk() As Decimal
        Get
            Return mPJPnk
        End Get
        Set(ByVal Value As Decimal)
            mPJPnk = Value
        End Set
    End Property
    Public Property PJPvtk() As Decimal
        Get
            Return mPJPvtk
        End Get
        Set(ByVal Value As Decimal)
            mPJPvtk = Value
        End Set
    End Property
    Public Property PJPvwk() As Decimal
        Get
            Return mPJPvwk
        End Get
        Set(ByVal Value As Decimal)
            mPJPvwk = Value
        End Set
    End Property
    Public Property PJPfk() As Decimal
        Get
            Return mPJPfk
        End Get
        Set(ByVal Value As Decimal)
            mPJPfk = Value
        End Set
    End Property
    Public Property PJPso() As Decimal
        Get
            Return mPJPso
        End Get
        Set(ByVal Value As Decimal)
            mPJPso = Value
        End Set
    End Property
    Public Property PJPverkauft() As Decimal
        Get
            Return mPJPverkauft
        End Get
        Set(ByVal Value As Decimal)
            mPJPverkauft = Value
        End Set
    End Property
    Public Property PJPloek() As String
        Get
            Return mPJPloek
        End Get
        Set(ByVal Value As String)
            mPJPloek = Value
        End Set
    End Property
    ''' <summary>
    ''' No setter touches PJPaeda when another property changes; it changes only when assigned
    ''' directly.
    ''' </summary>
    Public Property PJPaeda() As Date
        Get
            Return mPJPaeda
        End Get
        Set(ByVal Value As Date)
            mPJPaeda = Value
        End Set
    End Property
    Public Property PJPaeuser() As String
        Get
            Return mPJPaeuser
        End Get
        Set(ByVal Value As String)
            mPJPaeuser = Value
        End Set
    End Property
    Public Property PJPerda() As Date
        Get
            Return mPJPerda
        End Get
        Set(ByVal Value As Date)
            mPJPerda = Value
        End Set
    End Property
    Public Property PJPeruser() As String
        Get
            Return mPJPeruser
        End Get
        Set(ByVal Value As String)
            mPJPeruser = Value
        End Set
    End Property
#End Region

End Class
