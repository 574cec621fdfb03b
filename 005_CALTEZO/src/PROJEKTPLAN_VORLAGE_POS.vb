''' <summary>
''' One position of a project plan template (table PROJEKTPLAN_VORLAGE_POS, keyed by PPPprojplan
''' plus PPPposnr), as PROJEKTPLAN_VORLAGE_POSListe reads it. Its callers only fill and read the
''' properties.
''' </summary>
Public Class PROJEKTPLAN_VORLAGE_POS
    ''' <summary>
    ''' With mPPPposnr this forms the key named in the summary. The String part is Nothing and the
    ''' Long part is 0 until set.
    ''' </summary>
    Private mPPPprojplan As String
    Private mPPPposnr As Long
    Private mPPPbezeichnung As String
    ''' <summary>
    ''' A template position has a single week value, while a plan position in PROJEKTPLAN keeps both
    ''' PJPplanwoche and PJPwoche.
    ''' </summary>
    Private mPPPwoche As Long
    ''' <summary>
    ''' The per-cent fields from here to mPPPsoproz are Double, while PROJEKTPLAN keeps the amounts
    ''' of the same stems as Decimal. A value taken from here into a plan position therefore passes
    ''' a Double to Decimal conversion. Double can carry binary rounding; 0.1, for example, is not
    ''' stored exactly.
    ''' </summary>
    Private mPPPgkproz As Double
    Private mPPPekproz As Double
    Private mPPPbkproz As Double
    Private mPPPnkproz As Double
    Private mPPPvtkproz As Double
    Private mPPPvwkproz As Double
    Private mPPPfkproz As Double
    Private mPPPsoproz As Double
    ''' <summary>
    ''' mPPPverkauft is also Double but has no proz in its name, unlike the fields above;
    ''' PROJEKTPLAN keeps PJPverkauft as Decimal.
    ''' </summary>
    Private mPPPverkauft As Double
    ''' <summary>
    ''' It is stored as given; nothing here normalises it to "*" or a blank.
    ''' </summary>
    Private mPPPloek As String
    ''' <summary>
    ''' The Date fields hold Date.MinValue until a value is assigned.
    ''' </summary>
    Private mPPPaeda As Date
    Private mPPPaeuser As String
    Private mPPPerda As Date
    Private mPPPeruser As String

#Region "Eigenschaften"
    ''' <summary>
    ''' All properties pass values straight to and from their fields. No range is checked, so
    ''' per-cent values above 100 or below 0 are kept as given.
    ''' </summary>
    Public Property PPPprojplan() As String
        Get
            Return mPPPprojplan
        End Get
        Set(ByVal Value As String)
            mPPPprojplan = Value
        End Set
    End Property
    Public Property PPPposnr() As Long
        Get
            Return mPPPposnr
        End Get
        Set(ByVal Value As Long)
            mPPPposnr = Value
        End Set
    End Property
    Public Property PPPbezeichnung() As String
        Get
            Return mPPPbezeichnung
        End Get
        Set(ByVal Value As String)
            mPPPbezeichnung = Value
        End Set
    End Property
    Public Property PPPwoche() As Long
        Get
            Return mPPPwoche
        End Get
        Set(ByVal Value As Long)
            mPPPwoche = Value
        End Set
    End Property
    Public Property PPPgkproz() As Double
        Get
            Return mPPPgkproz
        End Get
        Set(ByVal Value As Double)
            mPPPgkproz = Value
        End Set
    End Property
    Public Property PPPekproz() As Double
        Get
            Return mPPPekproz
        End Get
        Set(ByVal Value As Double)
            mPPPekproz = Value
        End Set
    End Property
    Public Property PPPbkproz() As Double
        Get
            Return mPPPbkproz
        End Get
        Set(ByVal Value As Double)
            mPPPbkproz = Value
        End Set
    End Property
    Public Property PPPnkproz() As Double
        Get
            Return mPPPnkproz
        End Get
        Set(ByVal Value As Double)
            mPPPnkproz = Value
        End Set
    End Property
    Public Property PPPvtkproz() As Double
        Get
            Return mPPPvtkproz
        End Get
        Set(ByVal Value As Double)
            mPPPvtkproz = Value
        End Set
    End Property
    Public Property PPPvwkproz() As Double
        Get
            Return mPPPvwkproz
        End Get
        Set(ByVal Value As Double)
            mPPPvwkproz = Value
        End Set
    End Property
    Public Property PPPfkproz() As Double
        Get
            Return mPPPfkproz
        End Get
        Set(ByVal Value As Double)
            mPPPfkproz = Value
        End Set
    End Property
    Public Property PPPsoproz() As Double
        Get
            Return mPPPsoproz
        End Get
        Set(ByVal Value As Double)
            mPPPsoproz = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the Double exactly as it was set, or 0 if it was never assigned.
    ''' </summary>
    Public Property PPPverkauft() As Double
        Get
            Return mPPPverkauft
        End Get
        Set(ByVal Value As Double)
            mPPPverkauft = Value
        End Set
    End Property
    Public Property PPPloek() As String
        Get
            Return mPPPloek
        End Get
        Set(ByVal Value As String)
            mPPPloek = Value
        End Set
    End Property
    Public Property PPPaeda() As Date
        Get
            Return mPPPaeda
        End Get
        Set(ByVal Value As Date)
            mPPPaeda = Value
        End Set
    End Property
    Public Property PPPaeuser() As String
        Get
            Return mPPPaeuser
        End Get
        Set(ByVal Value As String)
            mPPPaeuser = Value
        End Set
    End Property
    Public Property PPPerda() As Date
        Get
            Return mPPPerda
        End Get
        Set(ByVal Value As Date)
            mPPPerda = Value
        End Set
    End Property
    Public Property PPPeruser() As String
        Get
            Return mPPPeruser
        End Get
        Set(ByVal Value As String)
            mPPPeruser = Value
        End Set
    End Property
#End Region

End Class
