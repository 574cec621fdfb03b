''' <summary>
''' One row of the CODE table (the head of a code table, keyed by CTKcodename), as CODEListe reads
''' it. Its callers only fill and read the properties. CTKsort, CTKnum1/2 and CTKdat1/2 hold what
''' CODEListe hands them: the value, or "" where the column is empty.
''' </summary>
Public Class CODE
    ''' <summary>
    ''' Each property below reads and writes exactly one of these fields with no check, conversion
    ''' or trimming, so whatever a caller assigns is what the next reader gets back.
    ''' </summary>
    Private mCTKcodename As String
    ''' <summary>
    ''' Declared As Object rather than a number so it can carry either a value or "". Code that
    ''' sorts or calculates with it must test for "" first, because CDec or CDbl on "" throws.
    ''' </summary>
    Private mCTKsort As Object
    Private mCTKcodeart As String
    Private mCTKtxt1 As String
    Private mCTKtxt2 As String
    Private mCTKtxt3 As String
    Private mCTKtxt4 As String
    Private mCTKtxt5 As String
    Private mCTKtxt6 As String
    Private mCTKmemo1 As String
    ''' <summary>
    ''' Both numeric slots are Object for the same reason as mCTKsort. Convert them only after
    ''' checking the content, since an empty column arrives here as "" and not as 0.
    ''' </summary>
    Private mCTKnum1 As Object
    Private mCTKnum2 As Object
    ''' <summary>
    ''' As Object, an empty date column stays distinct from a real date instead of collapsing into a
    ''' default Date value.
    ''' </summary>
    Private mCTKdat1 As Object
    Private mCTKdat2 As Object
    Private mCTKbemerkung As String
    Private mCTKloek As String
    ''' <summary>
    ''' A Date field cannot hold Nothing, so until it is set it reads as Date.MinValue. Callers can
    ''' test for that to see that no value was filled.
    ''' </summary>
    Private mCTKaeda As Date
    Private mCTKaeuser As String
    Private mCTKerda As Date
    Private mCTKeruser As String

#Region "Eigenschaften"
    ''' <summary>
    ''' The setter accepts any string, including Nothing or "". Uniqueness of this key is kept only
    ''' by the table, never by this class.
    ''' </summary>
    Public Property CTKcodename() As String
        Get
            Return mCTKcodename
        End Get
        Set(ByVal Value As String)
            mCTKcodename = Value
        End Set
    End Property
    ''' <summary>
    ''' Get returns the same object that was assigned, so a caller sees a number or "" exactly as
    ''' CODEListe stored it.
    ''' </summary>
    Public Property CTKsort() As Object
        Get
            Return mCTKsort
        End Get
        Set(ByVal Value As Object)
            mCTKsort = Value
        End Set
    End Property
    Public Property CTKcodeart() As String
        Get
            Return mCTKcodeart
        End Get
        Set(ByVal Value As String)
            mCTKcodeart = Value
        End Set
    End Property
    Public Property CTKtxt1() As String
        Get
            Return mCTKtxt1
        End Get
        Set(ByVal Value As String)
            mCTKtxt1 = Value
        End Set
    End Property
    Public Property CTKtxt2() As String
        Get
            Return mCTKtxt2
        End Get
        Set(ByVal Value As String)
            mCTKtxt2 = Value
        End Set
    End Property
    Public Property CTKtxt3() As String
        Get
            Return mCTKtxt3
        End Get
        Set(ByVal Value As String)
            mCTKtxt3 = Value
        End Set
    End Property
    Public Property CTKtxt4() As String
        Get
            Return mCTKtxt4
        End Get
        Set(ByVal Value As String)
            mCTKtxt4 = Value
        End Set
    End Property
    Public Property CTKtxt5() As String
        Get
            Return mCTKtxt5
        End Get
        Set(ByVal Value As String)
            mCTKtxt5 = Value
        End Set
    End Property
    Public Property CTKtxt6() As String
        Get
            Return mCTKtxt6
        End Get
        Set(ByVal Value As String)
            mCTKtxt6 = Value
        End Set
    End Property
    Public Property CTKmemo1() As String
        Get
            Return mCTKmemo1
        End Get
        Set(ByVal Value As String)
            mCTKmemo1 = Value
        End Set
    End Property
    Public Property CTKnum1() As Object
        Get
            Return mCTKnum1
        End Get
        Set(ByVal Value As Object)
            mCTKnum1 = Value
        End Set
    End Property
    Public Property CTKnum2() As Object
        Get
            Return mCTKnum2
        End Get
        Set(ByVal Value As Object)
            mCTKnum2 = Value
        End Set
    End Property
    Public Property CTKdat1() As Object
        Get
            Return mCTKdat1
        End Get
        Set(ByVal Value As Object)
            mCTKdat1 = Value
        End Set
    End Property
    Public Property CTKdat2() As Object
        Get
            Return mCTKdat2
        End Get
        Set(ByVal Value As Object)
            mCTKdat2 = Value
        End Set
    End Property
    Public Property CTKbemerkung() As String
        Get
            Return mCTKbemerkung
        End Get
        Set(ByVal Value As String)
            mCTKbemerkung = Value
        End Set
    End Property
    Public Property CTKloek() As String
        Get
            Return mCTKloek
        End Get
        Set(ByVal Value As String)
            mCTKloek = Value
        End Set
    End Property
    Public Property CTKaeda() As Date
        Get
            Return mCTKaeda
        End Get
        Set(ByVal Value As Date)
            mCTKaeda = Value
        End Set
    End Property
    Public Property CTKaeuser() As String
        Get
            Return mCTKaeuser
        End Get
        Set(ByVal Value As String)
            mCTKaeuser = Value
        End Set
    End Property
    Public Property CTKerda() As Date
        Get
            Return mCTKerda
        End Get
        Set(ByVal Value As Date)
            mCTKerda = Value
        End Set
    End Property
    Public Property CTKeruser() As String
        Get
            Return mCTKeruser
        End Get
        Set(ByVal Value As String)
            mCTKeruser = Value
        End Set
    End Property
#End Region

End Class
