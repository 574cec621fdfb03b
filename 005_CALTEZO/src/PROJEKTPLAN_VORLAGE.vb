''' <summary>
''' The head of a project plan template (table PROJEKTPLAN_VORLAGE, keyed by PPKprojplan), as
''' PROJEKTPLAN_VORLAGEListe reads it. Its callers only fill and read the properties.
''' </summary>
Public Class PROJEKTPLAN_VORLAGE
    ''' <summary>
    ''' This is the key named in the summary. As a String it is Nothing until set, and nothing here
    ''' trims or checks it.
    ''' </summary>
    Private mPPKprojplan As String
    Private mPPKbezeichnung As String
    Private mPPKbemerkung As String
    ''' <summary>
    ''' It is stored as given; nothing ties it to "*" or a blank, as Update_PROJEKT does for PJloek.
    ''' </summary>
    Private mPPKloek As String
    ''' <summary>
    ''' Both Date fields hold Date.MinValue until a value is assigned.
    ''' </summary>
    Private mPPKaeda As Date
    Private mPPKaeuser As String
    Private mPPKerda As Date
    Private mPPKeruser As String

#Region "Eigenschaften"
    ''' <summary>
    ''' The properties only pass values to and from their fields, so this class keeps no rule of its
    ''' own.
    ''' </summary>
    Public Property PPKprojplan() As String
        Get
            Return mPPKprojplan
        End Get
        Set(ByVal Value As String)
            mPPKprojplan = Value
        End Set
    End Property
    Public Property PPKbezeichnung() As String
        Get
            Return mPPKbezeichnung
        End Get
        Set(ByVal Value As String)
            mPPKbezeichnung = Value
        End Set
    End Property
    ''' <summary>
    ''' PPKbemerkung takes text of any length; the class sets no limit.
    ''' </summary>
    Public Property PPKbemerkung() As String
        Get
            Return mPPKbemerkung
        End Get
        Set(ByVal Value As String)
            mPPKbemerkung = Value
        End Set
    End Property
    Public Property PPKloek() As String
        Get
            Return mPPKloek
        End Get
        Set(ByVal Value As String)
            mPPKloek = Value
        End Set
    End Property
    Public Property PPKaeda() As Date
        Get
            Return mPPKaeda
        End Get
        Set(ByVal Value As Date)
            mPPKaeda = Value
        End Set
    End Property
    Public Property PPKaeuser() As String
        Get
            Return mPPKaeuser
        End Get
        Set(ByVal Value As String)
            mPPKaeuser = Value
        End Set
    End Property
    Public Property PPKerda() As Date
        Get
            Return mPPKerda
        End Get
        Set(ByVal Value As Date)
            mPPKerda = Value
        End Set
    End Property
    Public Property PPKeruser() As String
        Get
            Return mPPKeruser
        End Get
        Set(ByVal Value As String)
            mPPKeruser = Value
        End Set
    End Property
#End Region

End Class
