''' <summary>
''' One trade of a trade template (table GEWERK_VORLAGE_POS, keyed by GWPgwvorlage, GWPgewgruppe and
''' GWPgewerknr), as GEWERK_VORLAGE_POSListe (modListen.vb) reads it. Its callers only fill and read
''' the properties.
''' </summary>
Public Class GEWERK_VORLAGE_POS
    ''' <summary>
    ''' The three key parts are Strings and are stored exactly as set. The class does no trimming,
    ''' padding or checks, so two keys differ just as their strings differ, and any normalising must
    ''' happen where the fields are filled.
    ''' </summary>
    Private mGWPgwvorlage As String
    Private mGWPgewgruppe As String
    Private mGWPgewerknr As String
    Private mGWPbezeichnung As String
    ''' <summary>
    ''' GWPgewgruppeU is a separate field from GWPgewgruppe, so setting one never changes the other.
    ''' </summary>
    Private mGWPgewgruppeU As String
    Private mGWPart As String
    ''' <summary>
    ''' Decimal fields start at 0 and String fields at Nothing until they are set. In VB, Nothing
    ''' equals an empty string under the = operator, so both read as empty in such tests.
    ''' </summary>
    Private mGWPwert As Decimal
    Private mGWPberechnung As String
    Private mGWPustproz As Decimal
    Private mGWPkostenart As String
    Private mGWPkonto As String
    Private mGWPkostSt As String
    Private mGWPkostTr As String
    Private mGWPloek As String
    ''' <summary>
    ''' Date is a value type, so an unset GWPaeda or GWPerda reads as Date.MinValue, not Nothing. A
    ''' VB comparison with Nothing is True for that value.
    ''' </summary>
    Private mGWPaeda As Date
    Private mGWPaeuser As String
    Private mGWPerda As Date
    Private mGWPeruser As String

#Region "Eigenschaften"
    ''' <summary>
    ''' Every property is a plain pass-through to its m-prefixed field. The getter returns the field
    ''' and the setter stores Value with no validation, conversion or change notice, so out-of-range
    ''' values reach whatever code later saves them.
    ''' </summary>
    Public Property GWPgwvorlage() As String
        Get
            Return mGWPgwvorlage
        End Get
        Set(ByVal Value As String)
            mGWPgwvorlage = Value
        End Set
    End Property
    Public Property GWPgewgruppe() As String
        Get
            Return mGWPgewgruppe
        End Get
        Set(ByVal Value As String)
            mGWPgewgruppe = Value
        End Set
    End Property
    Public Property GWPgewerknr() As String
        Get
            Return mGWPgewerknr
        End Get
        Set(ByVal Value As String)
            mGWPgewerknr = Value
        End Set
    End Property
    Public Property GWPbezeichnung() As String
        Get
            Return mGWPbezeichnung
        End Get
        Set(ByVal Value As String)
            mGWPbezeichnung = Value
        End Set
    End Property
    Public Property GWPgewgruppeU() As String
        Get
            Return mGWPgewgruppeU
        End Get
        Set(ByVal Value As String)
            mGWPgewgruppeU = Value
        End Set
    End Property
    Public Property GWPart() As String
        Get
            Return mGWPart
        End Get
        Set(ByVal Value As String)
            mGWPart = Value
        End Set
    End Property
    ''' <summary>
    ''' GWPwert and GWPustproz accept any Decimal, including zero and negatives. Nothing here limits
    ''' their scale or range.
    ''' </summary>
    Public Property GWPwert() As Decimal
        Get
            Return mGWPwert
        End Get
        Set(ByVal Value As Decimal)
            mGWPwert = Value
        End Set
    End Property
    Public Property GWPberechnung() As String
        Get
            Return mGWPberechnung
        End Get
        Set(ByVal Value As String)
            mGWPberechnung = Value
        End Set
    End Property
    Public Property GWPustproz() As Decimal
        Get
            Return mGWPustproz
        End Get
        Set(ByVal Value As Decimal)
            mGWPustproz = Value
        End Set
    End Property
    Public Property GWPkostenart() As String
        Get
            Return mGWPkostenart
        End Get
        Set(ByVal Value As String)
            mGWPkostenart = Value
        End Set
    End Property
    Public Property GWPkonto() As String
        Get
            Return mGWPkonto
        End Get
        Set(ByVal Value As String)
            mGWPkonto = Value
        End Set
    End Property
    Public Property GWPkostSt() As String
        Get
            Return mGWPkostSt
        End Get
        Set(ByVal Value As String)
            mGWPkostSt = Value
        End Set
    End Property
    Public Property GWPkostTr() As String
        Get
            Return mGWPkostTr
        End Get
        Set(ByVal Value As String)
            mGWPkostTr = Value
        End Set
    End Property
    Public Property GWPloek() As String
        Get
            Return mGWPloek
        End Get
        Set(ByVal Value As String)
            mGWPloek = Value
        End Set
    End Property
    Public Property GWPaeda() As Date
        Get
            Return mGWPaeda
        End Get
        Set(ByVal Value As Date)
            mGWPaeda = Value
        End Set
    End Property
    Public Property GWPaeuser() As String
        Get
            Return mGWPaeuser
        End Get
        Set(ByVal Value As String)
            mGWPaeuser = Value
        End Set
    End Property
    Public Property GWPerda() As Date
        Get
            Return mGWPerda
        End Get
        Set(ByVal Value As Date)
            mGWPerda = Value
        End Set
    End Property
    ''' <summary>
    ''' GWPeruser is the last property. The class has no constructor of its own, so a fresh instance
    ''' carries only the field defaults until a caller sets each property.
    ''' </summary>
    Public Property GWPeruser() As String
        Get
            Return mGWPeruser
        End Get
        Set(ByVal Value As String)
            mGWPeruser = Value
        End Set
    End Property
#End Region

End Class
