''' <summary>
''' One row of the DOK_GEW table (a document linked to a trade), with the _ST fields of the linked
''' SYSTORE row, as DOK_GEWListe reads it. Its callers only fill and read the properties.
''' </summary>
Public Class DOK_GEW
    ''' <summary>
    ''' DGW fields hold the DOK_GEW columns themselves, and the m_ST fields further down hold the
    ''' SYSTORE values. One instance therefore carries both the link row and the stored file's
    ''' metadata.
    ''' </summary>
    Private mDGWprojektnr As Long
    Private mDGWbaulos As String
    Private mDGWgewgruppe As String
    Private mDGWgewerknr As String
    ''' <summary>
    ''' A Long, so it reads 0 until set and never Nothing. A 0 here cannot be told apart from an
    ''' explicit 0 without knowing how the row was filled.
    ''' </summary>
    Private mDGWstoreid As Long
    Private mDGWloek As String
    ''' <summary>
    ''' Change and creation dates are value types that default to Date.MinValue, so an unset date is
    ''' still a valid Date and compares earlier than any real one.
    ''' </summary>
    Private mDGWaeda As Date
    Private mDGWaeuser As String
    Private mDGWerda As Date
    Private mDGWeruser As String
    ''' <summary>
    ''' Nothing in this class ties these _ST fields to mDGWstoreid. The code that fills the object
    ''' must keep the two consistent when it sets one without the other.
    ''' </summary>
    Private m_STtitel As String
    Private m_STdescription As String
    ''' <summary>
    ''' Like the DGW dates, this reads as Date.MinValue when no SYSTORE date was set.
    ''' </summary>
    Private m_STdatum As Date
    Private m_STfileorig As String
    Private m_STfilename As String
    ''' <summary>
    ''' Held as Long, so file sizes beyond the Integer range still fit.
    ''' </summary>
    Private m_STfilesize As Long
    Private m_STfiletype As String
    Private m_SThash As String
    ''' <summary>
    ''' Revision, checkout and inactive flags are value types. An instance built without SYSTORE
    ''' values still reads 0 and False for them rather than Nothing.
    ''' </summary>
    Private m_STrevision As Long
    Private m_STcheckout As Boolean
    Private m_STstoremode As String
    Private m_STklasse As String
    Private m_STinaktiv As Boolean

#Region "Eigenschaften"
    ''' <summary>
    ''' The project number is a Long and the lot, group and trade numbers are strings, so a caller
    ''' matching rows must compare each with its own type.
    ''' </summary>
    Public Property DGWprojektnr() As Long
        Get
            Return mDGWprojektnr
        End Get
        Set(ByVal Value As Long)
            mDGWprojektnr = Value
        End Set
    End Property
    Public Property DGWbaulos() As String
        Get
            Return mDGWbaulos
        End Get
        Set(ByVal Value As String)
            mDGWbaulos = Value
        End Set
    End Property
    Public Property DGWgewgruppe() As String
        Get
            Return mDGWgewgruppe
        End Get
        Set(ByVal Value As String)
            mDGWgewgruppe = Value
        End Set
    End Property
    Public Property DGWgewerknr() As String
        Get
            Return mDGWgewerknr
        End Get
        Set(ByVal Value As String)
            mDGWgewerknr = Value
        End Set
    End Property
    Public Property DGWstoreid() As Long
        Get
            Return mDGWstoreid
        End Get
        Set(ByVal Value As Long)
            mDGWstoreid = Value
        End Set
    End Property
    Public Property DGWloek() As String
        Get
            Return mDGWloek
        End Get
        Set(ByVal Value As String)
            mDGWloek = Value
        End Set
    End Property
    Public Property DGWaeda() As Date
        Get
            Return mDGWaeda
        End Get
        Set(ByVal Value As Date)
            mDGWaeda = Value
        End Set
    End Property
    Public Property DGWaeuser() As String
        Get
            Return mDGWaeuser
        End Get
        Set(ByVal Value As String)
            mDGWaeuser = Value
        End Set
    End Property
    Public Property DGWerda() As Date
        Get
            Return mDGWerda
        End Get
        Set(ByVal Value As Date)
            mDGWerda = Value
        End Set
    End Property
    Public Property DGWeruser() As String
        Get
            Return mDGWeruser
        End Get
        Set(ByVal Value As String)
            mDGWeruser = Value
        End Set
    End Property
    ''' <summary>
    ''' Visual Basic allows an identifier to start with an underscore when a letter follows, so
    ''' callers write the underscore as part of the name, as in x._STtitel.
    ''' </summary>
    Public Property _STtitel() As String
        Get
            Return m_STtitel
        End Get
        Set(ByVal Value As String)
            m_STtitel = Value
        End Set
    End Property
    Public Property _STdescription() As String
        Get
            Return m_STdescription
        End Get
        Set(ByVal Value As String)
            m_STdescription = Value
        End Set
    End Property
    Public Property _STdatum() As Date
        Get
            Return m_STdatum
        End Get
        Set(ByVal Value As Date)
            m_STdatum = Value
        End Set
    End Property
    Public Property _STfileorig() As String
        Get
            Return m_STfileorig
        End Get
        Set(ByVal Value As String)
            m_STfileorig = Value
        End Set
    End Property
    Public Property _STfilename() As String
        Get
            Return m_STfilename
        End Get
        Set(ByVal Value As String)
            m_STfilename = Value
        End Set
    End Property
    Public Property _STfilesize() As Long
        Get
            Return m_STfilesize
        End Get
        Set(ByVal Value As Long)
            m_STfilesize = Value
        End Set
    End Property
    Public Property _STfiletype() As String
        Get
            Return m_STfiletype
        End Get
        Set(ByVal Value As String)
            m_STfiletype = Value
        End Set
    End Property
    ''' <summary>
    ''' The hash is kept as plain text exactly as assigned. This class neither computes nor checks
    ''' it against the file.
    ''' </summary>
    Public Property _SThash() As String
        Get
            Return m_SThash
        End Get
        Set(ByVal Value As String)
            m_SThash = Value
        End Set
    End Property
    Public Property _STrevision() As Long
        Get
            Return m_STrevision
        End Get
        Set(ByVal Value As Long)
            m_STrevision = Value
        End Set
    End Property
    ''' <summary>
    ''' Defaults to False, so an object whose SYSTORE values were never set reports the file as not
    ''' checked out.
    ''' </summary>
    Public Property _STcheckout() As Boolean
        Get
            Return m_STcheckout
        End Get
        Set(ByVal Value As Boolean)
            m_STcheckout = Value
        End Set
    End Property
    Public Property _STstoremode() As String
        Get
            Return m_STstoremode
        End Get
        Set(ByVal Value As String)
            m_STstoremode = Value
        End Set
    End Property
    Public Property _STklasse() As String
        Get
            Return m_STklasse
        End Get
        Set(ByVal Value As String)
            m_STklasse = Value
        End Set
    End Property
    ''' <summary>
    ''' Also defaults to False, which reads as active when no SYSTORE value was assigned.
    ''' </summary>
    Public Property _STinaktiv() As Boolean
        Get
            Return m_STinaktiv
        End Get
        Set(ByVal Value As Boolean)
            m_STinaktiv = Value
        End Set
    End Property
#End Region

End Class
