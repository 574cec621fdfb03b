''' <summary>
''' One row of the report table ZREPORT2 (Herkunft, Sort, month values V01..V12, Total), as
''' ZREPORT2Liste reads it. Its callers only fill and read the properties.
''' </summary>
Public Class ZREPORT2
    ''' <summary>
    ''' Herkunft is text here but a Long in ZREPORT1, so the two row types can't share it without a
    ''' conversion.
    ''' </summary>
    Private mHerkunft As String
    ''' <summary>
    ''' Sort is its own Long column; the class itself never uses it to order anything.
    ''' </summary>
    Private mSort As Long
    ''' <summary>
    ''' Unlike ZREPORT1, the month values are Long numbers: they start at 0 and hold whole numbers
    ''' only.
    ''' </summary>
    Private mV01 As Long
    Private mV02 As Long
    Private mV03 As Long
    Private mV04 As Long
    Private mV05 As Long
    Private mV06 As Long
    Private mV07 As Long
    Private mV08 As Long
    Private mV09 As Long
    Private mV10 As Long
    Private mV11 As Long
    Private mV12 As Long
    ''' <summary>
    ''' Total is a plain stored value, not the sum of the months: with V01 = 3, V02 = 4 and Total
    ''' never set, Total reads 0.
    ''' </summary>
    Private mTotal As Long

#Region "Eigenschaften"
    ''' <summary>
    ''' Each property passes its value straight to and from its field without any check.
    ''' </summary>
    Public Property Herkunft() As String
        Get
            Return mHerkunft
        End Get
        Set(ByVal Value As String)
            mHerkunft = Value
        End Set
    End Property
    Public Property Sort() As Long
        Get
            Return mSort
        End Get
        Set(ByVal Value As Long)
            mSort = Value
        End Set
    End Property
    Public Property V01() As Long
        Get
            Return mV01
        End Get
        Set(ByVal Value As Long)
            mV01 = Value
        End Set
    End Property
    Public Property V02() As Long
        Get
            Return mV02
        End Get
        Set(ByVal Value As Long)
            mV02 = Value
        End Set
    End Property
    Public Property V03() As Long
        Get
            Return mV03
        End Get
        Set(ByVal Value As Long)
            mV03 = Value
        End Set
    End Property
    Public Property V04() As Long
        Get
            Return mV04
        End Get
        Set(ByVal Value As Long)
            mV04 = Value
        End Set
    End Property
    Public Property V05() As Long
        Get
            Return mV05
        End Get
        Set(ByVal Value As Long)
            mV05 = Value
        End Set
    End Property
    Public Property V06() As Long
        Get
            Return mV06
        End Get
        Set(ByVal Value As Long)
            mV06 = Value
        End Set
    End Property
    Public Property V07() As Long
        Get
            Return mV07
        End Get
        Set(ByVal Value As Long)
            mV07 = Value
        End Set
    End Property
    Public Property V08() As Long
        Get
            Return mV08
        End Get
        Set(ByVal Value As Long)
            mV08 = Value
        End Set
    End Property
    Public Property V09() As Long
        Get
            Return mV09
        End Get
        Set(ByVal Value As Long)
            mV09 = Value
        End Set
    End Property
    Public Property V10() As Long
        Get
            Return mV10
        End Get
        Set(ByVal Value As Long)
            mV10 = Value
        End Set
    End Property
    Public Property V11() As Long
        Get
            Return mV11
        End Get
        Set(ByVal Value As Long)
            mV11 = Value
        End Set
    End Property
    Public Property V12() As Long
        Get
            Return mV12
        End Get
        Set(ByVal Value As Long)
            mV12 = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting Total doesn't touch the months, and setting a month doesn't touch Total; only the
    ''' code that fills the row keeps them in step.
    ''' </summary>
    Public Property Total() As Long
        Get
            Return mTotal
        End Get
        Set(ByVal Value As Long)
            mTotal = Value
        End Set
    End Property
#End Region

End Class
