' Holds one row of the ZREPORT15 report table in private fields exposed as properties, and writes
' such a row to the database through the shared connection gCnn. Insert_ZREPORT15 works on the
' object passed to it, not on its own instance fields. It first rewrites double quotes in ADsube,
' then binds all fourteen columns as positional OLE DB parameters and runs the command through
' OleCommand. Any runtime error is shown in a message box and becomes a False return.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class ZREPORT15
    ''' <summary>
    ''' Unset string fields stay Nothing and numeric fields stay 0; the insert sends a Nothing
    ''' string as "" and numbers as they are.
    ''' </summary>
    Private mPJprojektnr As Long
    Private mADadnr As Long
    Private mERwvnr As Long
    Private mSort As String
    Private mERposnr As Long
    Private mADsube As String
    Private mRechnungsart As String
    Private mERerechnungsnr As String
    ''' <summary>
    ''' Both dates are held as plain text and bound unchanged, with no parsing or format check.
    ''' </summary>
    Private mERdatum As String
    Private mERwcd As String
    Private mERzahlbetrag As Decimal
    Private mERdatbezahlt As String
    Private mWVprognose As Decimal
    Private mWVoffen As Decimal

    Public Function Insert_ZREPORT15(ByVal mZREPORT15 As ZREPORT15) As Boolean
        ' Any runtime error in the body jumps to L0, which has no Resume, so every error path ends
        ' the call with False.
        On Error GoTo L0
        ' The return value is not needed, because the argument is a class instance and ADsube is
        ' changed on the caller's own object, which keeps the replaced text after the call.
        Replace_Az(mZREPORT15)

        ' OLE DB binds "?" markers by position, so the AddWithValue calls must stay in the same
        ' order as the column list; the "@" names play no part in matching.
        Dim myOleCmd As New OleDb.OleDbCommand("INSERT INTO ZREPORT15 (PJprojektnr, ADadnr, Sort, ADsube, ERwvnr, ERposnr, Rechnungsart, ERerechnungsnr, ERdatum, ERwcd, ERzahlbetrag, ERdatbezahlt, WVprognose, WVoffen) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", gCnn)
        ' The Long key fields are bound as strings, not as numbers.
        myOleCmd.Parameters.AddWithValue("@PJprojektnr", CStr(mZREPORT15.PJprojektnr))
        myOleCmd.Parameters.AddWithValue("@ADadnr", CStr(mZREPORT15.ADadnr))
        ' If(x, "") puts "" in place of Nothing, so a string property that was never set still
        ' yields a parameter with a value.
        myOleCmd.Parameters.AddWithValue("@Sort", If(mZREPORT15.Sort, ""))
        myOleCmd.Parameters.AddWithValue("@ADsube", If(mZREPORT15.ADsube, ""))
        myOleCmd.Parameters.AddWithValue("@ERwvnr", CStr(mZREPORT15.ERwvnr))
        myOleCmd.Parameters.AddWithValue("@ERposnr", CStr(mZREPORT15.ERposnr))
        myOleCmd.Parameters.AddWithValue("@Rechnungsart", If(mZREPORT15.Rechnungsart, ""))
        myOleCmd.Parameters.AddWithValue("@ERerechnungsnr", If(mZREPORT15.ERerechnungsnr, ""))
        myOleCmd.Parameters.AddWithValue("@ERdatum", If(mZREPORT15.ERdatum, ""))
        myOleCmd.Parameters.AddWithValue("@ERwcd", If(mZREPORT15.ERwcd, ""))
        ' Decimal amounts are bound as whatever StrFld returns for them, not as Decimal values.
        myOleCmd.Parameters.AddWithValue("@ERzahlbetrag", StrFld(mZREPORT15.ERzahlbetrag))
        myOleCmd.Parameters.AddWithValue("@ERdatbezahlt", If(mZREPORT15.ERdatbezahlt, ""))
        myOleCmd.Parameters.AddWithValue("@WVprognose", StrFld(mZREPORT15.WVprognose))
        myOleCmd.Parameters.AddWithValue("@WVoffen", StrFld(mZREPORT15.WVoffen))

        ' The table name is passed along to OleCommand; a False result here returns False without
        ' a message from this method.
        If Not OleCommand(myOleCmd, "ZREPORT15") Then
            Return False
        End If

        Return True
L0:
        ' A duplicate key is recognised from the error text and gets its own message, and any
        ' other error shows its number and description; both paths return False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, "Fehler in Insert ZREPORT15")
            Return False
        End If
        MsgBox("Fehler: " & CStr(Err.Number) & " - " & Err.Description, vbCritical, "Fehler in Insert ZREPORT15")
        Return False
    End Function

    ''' <summary>
    ''' Every double quote in ADsube becomes a single quote, so A"B is stored as A'B; no other field
    ''' is touched.
    ''' </summary>
    Private Function Replace_Az(ByVal mZREPORT15 As ZREPORT15) As ZREPORT15
        mZREPORT15.ADsube = Replace(mZREPORT15.ADsube, """", "'")
        Return mZREPORT15
    End Function

    ''' <summary>
    ''' These properties store and return their fields without checks, so any value, including
    ''' Nothing, reaches the insert as set.
    ''' </summary>
    Public Property PJprojektnr() As Long
        Get
            Return mPJprojektnr
        End Get
        Set(ByVal value As Long)
            mPJprojektnr = value
        End Set
    End Property

    Public Property ADadnr() As Long
        Get
            Return mADadnr
        End Get
        Set(ByVal value As Long)
            mADadnr = value
        End Set
    End Property

    Public Property ADsube() As String
        Get
            Return mADsube
        End Get
        Set(ByVal value As String)
            mADsube = value
        End Set
    End Property

    Public Property Sort() As String
        Get
            Return mSort
        End Get
        Set(ByVal value As String)
            mSort = value
        End Set
    End Property

    Public Property ERwvnr() As Long
        Get
            Return mERwvnr
        End Get
        Set(ByVal value As Long)
            mERwvnr = value
        End Set
    End Property

    Public Property ERposnr() As Long
        Get
            Return mERposnr
        End Get
        Set(ByVal value As Long)
            mERposnr = value
        End Set
    End Property

    Public Property Rechnungsart() As String
        Get
            Return mRechnungsart
        End Get
        Set(ByVal value As String)
            mRechnungsart = value
        End Set
    End Property

    Public Property ERerechnungsnr() As String
        Get
            Return mERerechnungsnr
        End Get
        Set(ByVal value As String)
            mERerechnungsnr = value
        End Set
    End Property

    Public Property ERdatum() As String
        Get
            Return mERdatum
        End Get
        Set(ByVal value As String)
            mERdatum = value
        End Set
    End Property

    Public Property ERwcd() As String
        Get
            Return mERwcd
        End Get
        Set(ByVal value As String)
            mERwcd = value
        End Set
    End Property

    ''' <summary>
    ''' The three Decimal properties below are the fields that Insert_ZREPORT15 passes through
    ''' StrFld.
    ''' </summary>
    Public Property ERzahlbetrag() As Decimal
        Get
            Return mERzahlbetrag
        End Get
        Set(ByVal value As Decimal)
            mERzahlbetrag = value
        End Set
    End Property

    Public Property ERdatbezahlt() As String
        Get
            Return mERdatbezahlt
        End Get
        Set(ByVal value As String)
            mERdatbezahlt = value
        End Set
    End Property

    Public Property WVprognose() As Decimal
        Get
            Return mWVprognose
        End Get
        Set(ByVal value As Decimal)
            mWVprognose = value
        End Set
    End Property

    Public Property WVoffen() As Decimal
        Get
            Return mWVoffen
        End Get
        Set(ByVal value As Decimal)
            mWVoffen = value
        End Set
    End Property
End Class
