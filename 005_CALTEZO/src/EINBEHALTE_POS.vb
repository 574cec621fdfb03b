''' <summary>
''' One position of a retention template (table EINBEHALTE_POS, keyed by EAPeavorlagenr plus
''' EAPeanr), as EINBEHALTE_POSListe reads it. Its callers only fill and read the properties.
''' </summary>
Public Class EINBEHALTE_POS
    ''' <summary>
    ''' Together with mEAPeanr this forms the row key. A String and a Long, so the number reads 0
    ''' until set.
    ''' </summary>
    Private mEAPeavorlagenr As String
    Private mEAPeanr As Long
    Private mEAPbezeichnung As String
    Private mEAPabzugsart As String
    ''' <summary>
    ''' Percent, amount and both day counts are Decimal, which keeps exact decimal digits when
    ''' positions are added up. All of them read 0 until set.
    ''' </summary>
    Private mEAPprozent As Decimal
    Private mEAPbetrag As Decimal
    ''' <summary>
    ''' Decimal day counts allow fractional days, and no rounding to whole days happens here.
    ''' </summary>
    Private mEAPtage As Decimal
    Private mEAPtageTR As Decimal
    ''' <summary>
    ''' The reference quantity and both calculation-basis fields are free strings. This class checks
    ''' none of them against any list of allowed values.
    ''' </summary>
    Private mEAPbezugsgroesse As String
    Private mEAPberbastr As String
    Private mEAPberbassr As String
    Private mEAPloek As String
    ''' <summary>
    ''' Dates default to Date.MinValue rather than Nothing, so an unset change or creation date is
    ''' still a valid, very early Date.
    ''' </summary>
    Private mEAPaeda As Date
    Private mEAPaeuser As String
    Private mEAPerda As Date
    Private mEAPeruser As String

#Region "Eigenschaften"
    ''' <summary>
    ''' The setter stores any string as given. Matching a position to its template relies on callers
    ''' assigning the same text as the template key.
    ''' </summary>
    Public Property EAPeavorlagenr() As String
        Get
            Return mEAPeavorlagenr
        End Get
        Set(ByVal Value As String)
            mEAPeavorlagenr = Value
        End Set
    End Property
    Public Property EAPeanr() As Long
        Get
            Return mEAPeanr
        End Get
        Set(ByVal Value As Long)
            mEAPeanr = Value
        End Set
    End Property
    Public Property EAPbezeichnung() As String
        Get
            Return mEAPbezeichnung
        End Get
        Set(ByVal Value As String)
            mEAPbezeichnung = Value
        End Set
    End Property
    Public Property EAPabzugsart() As String
        Get
            Return mEAPabzugsart
        End Get
        Set(ByVal Value As String)
            mEAPabzugsart = Value
        End Set
    End Property
    ''' <summary>
    ''' No range check: a percentage outside 0 to 100, or a negative amount or day count, is stored
    ''' unchanged.
    ''' </summary>
    Public Property EAPprozent() As Decimal
        Get
            Return mEAPprozent
        End Get
        Set(ByVal Value As Decimal)
            mEAPprozent = Value
        End Set
    End Property
    Public Property EAPbetrag() As Decimal
        Get
            Return mEAPbetrag
        End Get
        Set(ByVal Value As Decimal)
            mEAPbetrag = Value
        End Set
    End Property
    Public Property EAPtage() As Decimal
        Get
            Return mEAPtage
        End Get
        Set(ByVal Value As Decimal)
            mEAPtage = Value
        End Set
    End Property
    Public Property EAPtageTR() As Decimal
        Get
            Return mEAPtageTR
        End Get
        Set(ByVal Value As Decimal)
            mEAPtageTR = Value
        End Set
    End Property
    Public Property EAPbezugsgroesse() As String
        Get
            Return mEAPbezugsgroesse
        End Get
        Set(ByVal Value As String)
            mEAPbezugsgroesse = Value
        End Set
    End Property
    Public Property EAPberbastr() As String
        Get
            Return mEAPberbastr
        End Get
        Set(ByVal Value As String)
            mEAPberbastr = Value
        End Set
    End Property
    Public Property EAPberbassr() As String
        Get
            Return mEAPberbassr
        End Get
        Set(ByVal Value As String)
            mEAPberbassr = Value
        End Set
    End Property
    Public Property EAPloek() As String
        Get
            Return mEAPloek
        End Get
        Set(ByVal Value As String)
            mEAPloek = Value
        End Set
    End Property
    Public Property EAPaeda() As Date
        Get
            Return mEAPaeda
        End Get
        Set(ByVal Value As Date)
            mEAPaeda = Value
        End Set
    End Property
    Public Property EAPaeuser() As String
        Get
            Return mEAPaeuser
        End Get
        Set(ByVal Value As String)
            mEAPaeuser = Value
        End Set
    End Property
    Public Property EAPerda() As Date
        Get
            Return mEAPerda
        End Get
        Set(ByVal Value As Date)
            mEAPerda = Value
        End Set
    End Property
    Public Property EAPeruser() As String
        Get
            Return mEAPeruser
        End Get
        Set(ByVal Value As String)
            mEAPeruser = Value
        End Set
    End Property
#End Region

End Class
