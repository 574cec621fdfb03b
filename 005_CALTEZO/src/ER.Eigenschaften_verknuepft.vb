Partial Public Class ER


    ''' <summary>
    ''' Passes straight through to m_PJbankbic with no check or trimming, so Nothing or an empty
    ''' string is stored and returned unchanged; the other bank properties below behave the same
    ''' way.
    ''' </summary>
    Public Property _PJbankbic As String
        Get
            Return m_PJbankbic
        End Get
        Set(value As String)
            m_PJbankbic = value
        End Set
    End Property

    Public Property _PJbankkonto As String
        Get
            Return m_PJbankkonto
        End Get
        Set(value As String)
            m_PJbankkonto = value
        End Set
    End Property

    Public Property _PJbankiban As String
        Get
            Return m_PJbankiban
        End Get
        Set(value As String)
            m_PJbankiban = value
        End Set
    End Property

    Public Property _PJbankwortlaut As String
        Get
            Return m_PJbankwortlaut
        End Get
        Set(value As String)
            m_PJbankwortlaut = value
        End Set
    End Property

    'project.PJprojektart
    'project.PJprojektart_Txt2
    Public Property _PJprojektart As String
        Get
            Return m_PJprojektart
        End Get
        Set(value As String)
            m_PJprojektart = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the second text paired with _PJprojektart; the two are set independently, so nothing
    ''' here keeps them consistent.
    ''' </summary>
    Public Property _PJprojektartTxt2 As String
        Get
            Return m_PJprojektartTxt2
        End Get
        Set(value As String)
            m_PJprojektartTxt2 = value
        End Set
    End Property


    ''' <summary>
    ''' Unlike the _WVoffen amounts, this is a Double, so a value such as 0.1 is held as a binary
    ''' approximation rather than exactly.
    ''' </summary>
    Public Property ERustfikt As Double
        Get
            Return mERustfikt
        End Get
        Set(value As Double)
            mERustfikt = value
        End Set
    End Property

    ''' <summary>
    ''' Gross and net open amounts are stored separately; neither setter derives one from the other.
    ''' </summary>
    Public Property _WVoffenbrutto As Decimal
        Get
            Return m_WVoffenbrutto
        End Get
        Set(value As Decimal)
            m_WVoffenbrutto = value
        End Set
    End Property

    Public Property _WVoffennetto As Decimal
        Get
            Return m_WVoffennetto
        End Get
        Set(value As Decimal)
            m_WVoffennetto = value
        End Set
    End Property



    ''' <summary>
    ''' Stored as a String, so no numeric format is enforced.
    ''' </summary>
    Public Property _ELOid As String
        Get
            Return m_ELOid
        End Get
        Set(value As String)
            m_ELOid = value
        End Set
    End Property

End Class
