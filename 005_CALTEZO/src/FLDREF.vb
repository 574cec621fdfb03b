''' <summary>
''' The definition of one additional field (table FLDREF, keyed by FLDnr), as FLDREFListe reads it;
''' A_BO.InitZusatzfelder builds gDTfldref from these. Its callers only fill and read the
''' properties.
''' </summary>
Public Class FLDREF
    ''' <summary>
    ''' The 13 backing fields start at their type defaults until a caller sets them: 0 for the Long
    ''' fields, Nothing for the Strings, and the zero Date for the Dates.
    ''' </summary>
    Private mFLDnr As Long
    Private mFLDname As String
    Private mFLDsort As Long
    Private mFLDtyp As String
    Private mFLDcodeart As String
    Private mFLDformat As String
    ''' <summary>
    ''' FLDlaenge and FLDdez are independent Longs; nothing in this class relates one to the other
    ''' or limits their range.
    ''' </summary>
    Private mFLDlaenge As Long
    Private mFLDdez As Long
    ''' <summary>
    ''' FLDloek is held as a String, not a Boolean, and this class neither interprets nor normalizes
    ''' its content.
    ''' </summary>
    Private mFLDloek As String
    ''' <summary>
    ''' These change and creation stamps are only carried here; unlike a record class with Insert,
    ''' FLDREF never fills them from the clock or a user name.
    ''' </summary>
    Private mFLDaeda As Date
    Private mFLDaeuser As String
    Private mFLDerda As Date
    Private mFLDeruser As String

#Region "Eigenschaften"
    ''' <summary>
    ''' Every property here is a plain pass-through: the getter returns its field and the setter
    ''' stores the value unchanged, so Nothing or a negative number comes back exactly as set.
    ''' </summary>
    Public Property FLDnr() As Long
        Get
            Return mFLDnr
        End Get
        Set(ByVal Value As Long)
            mFLDnr = Value
        End Set
    End Property
    Public Property FLDname() As String
        Get
            Return mFLDname
        End Get
        Set(ByVal Value As String)
            mFLDname = Value
        End Set
    End Property
    Public Property FLDsort() As Long
        Get
            Return mFLDsort
        End Get
        Set(ByVal Value As Long)
            mFLDsort = Value
        End Set
    End Property
    Public Property FLDtyp() As String
        Get
            Return mFLDtyp
        End Get
        Set(ByVal Value As String)
            mFLDtyp = Value
        End Set
    End Property
    Public Property FLDcodeart() As String
        Get
            Return mFLDcodeart
        End Get
        Set(ByVal Value As String)
            mFLDcodeart = Value
        End Set
    End Property
    Public Property FLDformat() As String
        Get
            Return mFLDformat
        End Get
        Set(ByVal Value As String)
            mFLDformat = Value
        End Set
    End Property
    Public Property FLDlaenge() As Long
        Get
            Return mFLDlaenge
        End Get
        Set(ByVal Value As Long)
            mFLDlaenge = Value
        End Set
    End Property
    Public Property FLDdez() As Long
        Get
            Return mFLDdez
        End Get
        Set(ByVal Value As Long)
            mFLDdez = Value
        End Set
    End Property
    Public Property FLDloek() As String
        Get
            Return mFLDloek
        End Get
        Set(ByVal Value As String)
            mFLDloek = Value
        End Set
    End Property
    Public Property FLDaeda() As Date
        Get
            Return mFLDaeda
        End Get
        Set(ByVal Value As Date)
            mFLDaeda = Value
        End Set
    End Property
    Public Property FLDaeuser() As String
        Get
            Return mFLDaeuser
        End Get
        Set(ByVal Value As String)
            mFLDaeuser = Value
        End Set
    End Property
    ''' <summary>
    ''' Because Date is a value type, an unset FLDerda reads as the zero Date, never Nothing; test
    ''' for that value, not for Nothing.
    ''' </summary>
    Public Property FLDerda() As Date
        Get
            Return mFLDerda
        End Get
        Set(ByVal Value As Date)
            mFLDerda = Value
        End Set
    End Property
    Public Property FLDeruser() As String
        Get
            Return mFLDeruser
        End Get
        Set(ByVal Value As String)
            mFLDeruser = Value
        End Set
    End Property
#End Region

End Class
