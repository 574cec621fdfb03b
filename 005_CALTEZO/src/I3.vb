''' <summary>
''' Holds one address record of sixteen string fields and writes such records into table I3 through
''' OleDb commands on the shared connection GCON.syKonstanten.gCnnT. A caller fills an I3 through
''' its properties and passes it to Insert_I3, which can be called on any instance. Delete_I3
''' removes every row of the table. Both methods hand their command to GCON.syFunktionen.OleCommand
''' and return True only when it succeeds. A False result or any runtime error gives False, and
''' runtime errors are also shown to the user in a message box.
''' </summary>
Public Class I3
    ''' <summary>
    ''' The backing fields start as Nothing until a property is set; Insert_I3 turns any field still
    ''' unset into an empty string before writing.
    ''' </summary>
    Private mADRESSEN_KEY As String
    Private mADRESSEN_ANR1 As String
    Private mADRESSEN_ANR2 As String
    Private mADRESSEN_BANR As String
    Private mADRESSEN_NAM1 As String
    Private mADRESSEN_NAM2 As String
    Private mADRESSEN_TITEL As String
    Private mADRESSEN_ANSP As String
    Private mADRESSEN_STRA As String
    Private mADRESSEN_LAND As String
    Private mADRESSEN_PLZ As String
    Private mADRESSEN_ORT As String
    Private mADRESSEN_TELPRI As String
    Private mADRESSEN_TELMOB As String
    Private mADRESSEN_TELFIR As String
    Private mADRESSEN_FAX As String

    ''' <summary>
    ''' löschen aller Objekte in Tabelle I3
    ''' </summary>
    Public Function Delete_I3() As Boolean
        ' Any runtime error, including one raised while building the command, jumps to Fehler,
        ' which shows the error number and text and returns False instead of letting the error
        ' reach the caller.
        On Error GoTo Fehler
        Dim lSQL As String
        Dim lCMD As OleDb.OleDbCommand

        ' With no WHERE clause, the statement clears the whole table, not one record.
        lSQL = "DELETE FROM I3"
        lCMD = New OleDb.OleDbCommand(lSQL, GCON.syKonstanten.gCnnT)

        ' A False from OleCommand is passed straight back to the caller; this method shows no
        ' message of its own for that case.
        If GCON.syFunktionen.OleCommand(lCMD, "I3") = False Then
            Return False
        End If

        ' This Return must stay ahead of the Fehler label: without it, a successful run would fall
        ' into the handler, show an error box with number 0 and return False.
        Return True
Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_MISCHEN")
        Return False
    End Function

    ''' <summary>
    ''' speichern der Daten in der Tabelle
    ''' </summary>
    ''' <param name="mI3">Objekt aus der Klasse I3</param>
    Public Function Insert_I3(mI3 As I3) As Boolean
        ' The values are read from the mI3 argument, not from the instance the method is called
        ' on.
        On Error GoTo Fehler
        Dim lSQL As String
        Dim lCMD As OleDb.OleDbCommand

        ' The column list and the sixteen ? placeholders must stay in the same order, because the
        ' parameters below are matched to them by position.
        lSQL = "INSERT INTO I3 (ADRESSEN_KEY, ADRESSEN_ANR1, ADRESSEN_ANR2, " &
        "ADRESSEN_BANR, ADRESSEN_NAM1, ADRESSEN_NAM2, ADRESSEN_TITEL, " &
            "ADRESSEN_ANSP, ADRESSEN_STRA, ADRESSEN_LAND, ADRESSEN_PLZ, " &
            "ADRESSEN_ORT, ADRESSEN_TELPRI, ADRESSEN_TELMOB, ADRESSEN_TELFIR, " &
            "ADRESSEN_FAX) " &
            "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        lCMD = New OleDb.OleDbCommand(lSQL, GCON.syKonstanten.gCnnT)
        ' OleDb binds ? placeholders by position, so the "@" names are only labels and the order
        ' of these AddWithValue calls decides which column gets which value. If(x, "") sends an
        ' empty string for a property that was never set: an I3 with only ADRESSEN_KEY = "1"
        ' inserts "1" plus fifteen empty strings.
        lCMD.Parameters.AddWithValue("@ADRESSEN_KEY", If(mI3.ADRESSEN_KEY, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_ANR1", If(mI3.ADRESSEN_ANR1, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_ANR2", If(mI3.ADRESSEN_ANR2, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_BANR", If(mI3.ADRESSEN_BANR, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_NAM1", If(mI3.ADRESSEN_NAM1, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_NAM2", If(mI3.ADRESSEN_NAM2, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_TITEL", If(mI3.ADRESSEN_TITEL, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_ANSP", If(mI3.ADRESSEN_ANSP, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_STRA", If(mI3.ADRESSEN_STRA, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_LAND", If(mI3.ADRESSEN_LAND, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_PLZ", If(mI3.ADRESSEN_PLZ, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_ORT", If(mI3.ADRESSEN_ORT, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_TELPRI", If(mI3.ADRESSEN_TELPRI, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_TELMOB", If(mI3.ADRESSEN_TELMOB, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_TELFIR", If(mI3.ADRESSEN_TELFIR, ""))
        lCMD.Parameters.AddWithValue("@ADRESSEN_FAX", If(mI3.ADRESSEN_FAX, ""))

        If GCON.syFunktionen.OleCommand(lCMD, "I3") = False Then
            Return False
        End If

        Return True
Fehler:
        ' The error text goes to DupKeyError; when that returns True, the user sees a message that
        ' a row with this key already exists instead of the raw error text. Both branches return
        ' False.
        If GCON.syFunktionen.DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert MISCHEN")
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert I3")
        Return False
    End Function
#Region "properties"
    ''' <summary>
    ''' Every property here simply stores and returns its backing field with no checks, so any
    ''' string, including Nothing, is accepted.
    ''' </summary>
    Public Property ADRESSEN_KEY() As String
        Get
            ADRESSEN_KEY = mADRESSEN_KEY
        End Get
        Set(value As String)
            mADRESSEN_KEY = value
        End Set
    End Property
    Public Property ADRESSEN_ANR1() As String
        Get
            ADRESSEN_ANR1 = mADRESSEN_ANR1
        End Get
        Set(value As String)
            mADRESSEN_ANR1 = value
        End Set
    End Property
    Public Property ADRESSEN_ANR2() As String
        Get
            ADRESSEN_ANR2 = mADRESSEN_ANR2
        End Get
        Set(value As String)
            mADRESSEN_ANR2 = value
        End Set
    End Property
    Public Property ADRESSEN_BANR() As String
        Get
            ADRESSEN_BANR = mADRESSEN_BANR
        End Get
        Set(value As String)
            mADRESSEN_BANR = value
        End Set
    End Property
    Public Property ADRESSEN_NAM1() As String
        Get
            ADRESSEN_NAM1 = mADRESSEN_NAM1
        End Get
        Set(value As String)
            mADRESSEN_NAM1 = value
        End Set
    End Property
    Public Property ADRESSEN_NAM2() As String
        Get
            ADRESSEN_NAM2 = mADRESSEN_NAM2
        End Get
        Set(value As String)
            mADRESSEN_NAM2 = value
        End Set
    End Property
    Public Property ADRESSEN_TITEL() As String
        Get
            ADRESSEN_TITEL = mADRESSEN_TITEL
        End Get
        Set(value As String)
            mADRESSEN_TITEL = value
        End Set
    End Property
    Public Property ADRESSEN_ANSP() As String
        Get
            ADRESSEN_ANSP = mADRESSEN_ANSP
        End Get
        Set(value As String)
            mADRESSEN_ANSP = value
        End Set
    End Property
    Public Property ADRESSEN_STRA() As String
        Get
            ADRESSEN_STRA = mADRESSEN_STRA
        End Get
        Set(value As String)
            mADRESSEN_STRA = value
        End Set
    End Property
    Public Property ADRESSEN_LAND() As String
        Get
            ADRESSEN_LAND = mADRESSEN_LAND
        End Get
        Set(value As String)
            mADRESSEN_LAND = value
        End Set
    End Property
    Public Property ADRESSEN_PLZ() As String
        Get
            ADRESSEN_PLZ = mADRESSEN_PLZ
        End Get
        Set(value As String)
            mADRESSEN_PLZ = value
        End Set
    End Property
    Public Property ADRESSEN_ORT() As String
        Get
            ADRESSEN_ORT = mADRESSEN_ORT
        End Get
        Set(value As String)
            mADRESSEN_ORT = value
        End Set
    End Property
    Public Property ADRESSEN_TELPRI() As String
        Get
            ADRESSEN_TELPRI = mADRESSEN_TELPRI
        End Get
        Set(value As String)
            mADRESSEN_TELPRI = value
        End Set
    End Property
    Public Property ADRESSEN_TELMOB() As String
        Get
            ADRESSEN_TELMOB = mADRESSEN_TELMOB
        End Get
        Set(value As String)
            mADRESSEN_TELMOB = value
        End Set
    End Property
    Public Property ADRESSEN_TELFIR() As String
        Get
            ADRESSEN_TELFIR = mADRESSEN_TELFIR
        End Get
        Set(value As String)
            mADRESSEN_TELFIR = value
        End Set
    End Property
    Public Property ADRESSEN_FAX() As String
        Get
            ADRESSEN_FAX = mADRESSEN_FAX
        End Get
        Set(value As String)
            mADRESSEN_FAX = value
        End Set
    End Property
#End Region
End Class
