''' <summary>
''' Holds a flat set of values in eight private fields: one Long, six strings and one Date, each
''' exposed through a read-write property with the same name minus the "m" prefix. Each getter
''' returns its field unchanged, and each setter stores the given value without checks, conversion
''' or change notification, so callers may set the properties in any order. Until a property is set,
''' it returns the language default for its type: zero for Projektnr, Nothing for the strings, and
''' Date's default value for Resdat.
''' </summary>
Public Class MSGparms
    Private mProjektnr As Long
    Private mProjektbezeichnung As String
    Private mProjektcode As String
    Private mEinheit1 As String
    Private mEinheit1Art As String
    Private mEinheit2 As String
    Private mEinheit2Art As String
    Private mResdat As Date

    Public Property Projektnr As Long
        Get
            Return mProjektnr
        End Get
        Set(value As Long)
            mProjektnr = value
        End Set
    End Property

    Public Property Projektbezeichnung As String
        Get
            Return mProjektbezeichnung
        End Get
        Set(value As String)
            mProjektbezeichnung = value
        End Set
    End Property

    Public Property Projektcode As String
        Get
            Return mProjektcode
        End Get
        Set(value As String)
            mProjektcode = value
        End Set
    End Property

    Public Property Einheit1 As String
        Get
            Return mEinheit1
        End Get
        Set(value As String)
            mEinheit1 = value
        End Set
    End Property

    Public Property Einheit1Art As String
        Get
            Return mEinheit1Art
        End Get
        Set(value As String)
            mEinheit1Art = value
        End Set
    End Property

    Public Property Einheit2 As String
        Get
            Return mEinheit2
        End Get
        Set(value As String)
            mEinheit2 = value
        End Set
    End Property

    Public Property Einheit2Art As String
        Get
            Return mEinheit2Art
        End Get
        Set(value As String)
            mEinheit2Art = value
        End Set
    End Property

    Public Property Resdat As Date
        Get
            Return mResdat
        End Get
        Set(value As Date)
            mResdat = value
        End Set
    End Property


End Class
