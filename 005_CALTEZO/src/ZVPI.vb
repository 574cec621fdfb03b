''' <summary>
''' Plain data holder for one ZVPI table row, filled by ZVPIListe from the GUID, Name, Start,
''' ImportID and Matchcode columns. Start is its only numeric field and is stored as Long, while the
''' rest are strings. It has no database code or validation of its own.
''' </summary>
Public Class ZVPI
    Private mGUID As String
    Private mName As String
    Private mStart As Long
    Private mImportID As String
    Private mMatchcode As String
    Public Property GUID() As String
        Get
            GUID = mGUID
        End Get
        Set(ByVal Value As String)
            mGUID = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Name = mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property
    Public Property Start() As Long
        Get
            Start = mStart
        End Get
        Set(ByVal Value As Long)
            mStart = Value
        End Set
    End Property
    Public Property ImportID() As String
        Get
            ImportID = mImportID
        End Get
        Set(ByVal Value As String)
            mImportID = Value
        End Set
    End Property
    Public Property Matchcode() As String
        Get
            Matchcode = mMatchcode
        End Get
        Set(ByVal Value As String)
            mMatchcode = Value
        End Set
    End Property
End Class
