''' <summary>
''' One row of the report table ZREPORT1 (Herkunft, month values V01..V12, Total), as ZREPORT1Liste
''' reads it. Its callers only fill and read the properties.
''' </summary>
Public Class ZREPORT1
    ''' <summary>
    ''' Herkunft is a Long here, while ZREPORT2 keeps it as a String, so code that copies between
    ''' the two row types must convert it.
    ''' </summary>
    Private mHerkunft As Long
    ''' <summary>
    ''' Each month value is held as text: nothing converts or checks it, and until it is set the
    ''' field stays Nothing rather than an empty string.
    ''' </summary>
    Private mV01 As String
    Private mV02 As String
    Private mV03 As String
    Private mV04 As String
    Private mV05 As String
    Private mV06 As String
    Private mV07 As String
    Private mV08 As String
    Private mV09 As String
    Private mV10 As String
    Private mV11 As String
    Private mV12 As String
    ''' <summary>
    ''' Total is stored as given and is not worked out from V01 to V12; setting a month leaves it
    ''' unchanged, so whoever fills the row must set it to match.
    ''' </summary>
    Private mTotal As String

#Region "Eigenschaften"
    ''' <summary>
    ''' Every property reads and writes its field directly, with no check, conversion or change
    ''' notice, so the value set is the value read back.
    ''' </summary>
    Public Property Herkunft() As Long
        Get
            Return mHerkunft
        End Get
        Set(ByVal Value As Long)
            mHerkunft = Value
        End Set
    End Property
    Public Property V01() As String
        Get
            Return mV01
        End Get
        Set(ByVal Value As String)
            mV01 = Value
        End Set
    End Property
    Public Property V02() As String
        Get
            Return mV02
        End Get
        Set(ByVal Value As String)
            mV02 = Value
        End Set
    End Property
    Public Property V03() As String
        Get
            Return mV03
        End Get
        Set(ByVal Value As String)
            mV03 = Value
        End Set
    End Property
    Public Property V04() As String
        Get
            Return mV04
        End Get
        Set(ByVal Value As String)
            mV04 = Value
        End Set
    End Property
    Public Property V05() As String
        Get
            Return mV05
        End Get
        Set(ByVal Value As String)
            mV05 = Value
        End Set
    End Property
    Public Property V06() As String
        Get
            Return mV06
        End Get
        Set(ByVal Value As String)
            mV06 = Value
        End Set
    End Property
    Public Property V07() As String
        Get
            Return mV07
        End Get
        Set(ByVal Value As String)
            mV07 = Value
        End Set
    End Property
    Public Property V08() As String
        Get
            Return mV08
        End Get
        Set(ByVal Value As String)
            mV08 = Value
        End Set
    End Property
    Public Property V09() As String
        Get
            Return mV09
        End Get
        Set(ByVal Value As String)
            mV09 = Value
        End Set
    End Property
    Public Property V10() As String
        Get
            Return mV10
        End Get
        Set(ByVal Value As String)
            mV10 = Value
        End Set
    End Property
    Public Property V11() As String
        Get
            Return mV11
        End Get
        Set(ByVal Value As String)
            mV11 = Value
        End Set
    End Property
    Public Property V12() As String
        Get
            Return mV12
        End Get
        Set(ByVal Value As String)
            mV12 = Value
        End Set
    End Property
    ''' <summary>
    ''' Like the months, Total is text, so summing rows means parsing each value first.
    ''' </summary>
    Public Property Total() As String
        Get
            Return mTotal
        End Get
        Set(ByVal Value As String)
            mTotal = Value
        End Set
    End Property
#End Region

End Class
