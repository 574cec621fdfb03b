' Holds one row's values for the ZREPORT6 table in private fields exposed through plain get/set
' properties, and writes such a row with Insert_ZREPORT6. The insert reads every value from the
' instance passed in rather than from Me, so a caller fills an object's properties and hands it
' over. Values are bound as positional OleDb parameters on the gCnn connection and run through
' OleCommand. Failures end up as False, with a message box shown for errors raised inside the
' method.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class ZREPORT6
    ''' <summary>
    ''' Project number; the insert sends it as text through CStr, so an unset value is written as
    ''' "0".
    ''' </summary>
    Private mPJprojektnr As Long
    Private mTops As String
    Private mKaeufer As String
    Private mTopTG As String
    ''' <summary>
    ''' The Decimal fields default to 0 and can never be Nothing, so the insert passes each through
    ''' StrFld without the null check the String fields get.
    ''' </summary>
    Private mVTRn As Decimal
    Private mVTRu As Decimal
    Private mVTR As Decimal
    Private mMEP As Decimal
    Private mMIP As Decimal
    Private mGES As Decimal
    Private mRE As Decimal
    Private mZA As Decimal
    Private mZAth As Decimal
    Private mREOFF As Decimal
    Private mGESOFF As Decimal
    Private mMWSTDIFF As Decimal
    ''' <summary>
    ''' Dates are kept as strings, not Date values, and are inserted as given, with Nothing becoming
    ''' an empty string; no format check happens here.
    ''' </summary>
    Private mDatumVertrag As String
    Private mDatumUnterschrift As String
    Private mDatumÜbergabe As String
    Private mBemerkungen As String
    Private mBTVGP As Decimal
    Private mBTVGK As Decimal

    ''' <summary>
    ''' Returns True only when OleCommand reports success. The argument, not Me, supplies every
    ''' value, so calling it on one instance with another writes the other's data.
    ''' </summary>
    Public Function Insert_ZREPORT6(ByVal mZREPORT6 As ZREPORT6) As Boolean
        'Append Record
        On Error GoTo l0
        Dim dCOMM As OleDb.OleDbCommand
        Dim sSQ As String
        ' OleDb ignores parameter names and binds the ? markers strictly by position, so the 22
        ' AddWithValue calls below must stay in the same order as this column list.
        sSQ = "INSERT INTO ZREPORT6 (PJprojektnr, Tops, Kaeufer, TopTG, VTRn, VTRu, VTR, MEP, MIP, GES, RE, ZA, ZAth, REOFF, GESOFF, MWSTDIFF, BTVGP, BTVGK, DatumVertrag, DatumUnterschrift, DatumÜbergabe, Bemerkungen) VALUES (" &
        "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?" &
        ")"

        dCOMM = New OleDb.OleDbCommand(sSQ, gCnn)
        dCOMM.Parameters.AddWithValue("@PJprojektnr", CStr(mZREPORT6.PJprojektnr))
        ' If(x, "") replaces a Nothing string with an empty string so every placeholder gets a
        ' value; an unset Kaeufer is stored as "".
        dCOMM.Parameters.AddWithValue("@Tops", If(mZREPORT6.Tops, ""))
        dCOMM.Parameters.AddWithValue("@Kaeufer", If(mZREPORT6.Kaeufer, ""))
        dCOMM.Parameters.AddWithValue("@TopTG", If(mZREPORT6.TopTG, ""))
        ' Decimal amounts go through StrFld before binding, so the bound value is whatever StrFld
        ' returns.
        dCOMM.Parameters.AddWithValue("@VTRn", StrFld(mZREPORT6.VTRn))
        dCOMM.Parameters.AddWithValue("@VTRu", StrFld(mZREPORT6.VTRu))
        dCOMM.Parameters.AddWithValue("@VTR", StrFld(mZREPORT6.VTR))
        dCOMM.Parameters.AddWithValue("@MEP", StrFld(mZREPORT6.MEP))
        dCOMM.Parameters.AddWithValue("@MIP", StrFld(mZREPORT6.MIP))
        dCOMM.Parameters.AddWithValue("@GES", StrFld(mZREPORT6.GES))
        dCOMM.Parameters.AddWithValue("@RE", StrFld(mZREPORT6.RE))
        dCOMM.Parameters.AddWithValue("@ZA", StrFld(mZREPORT6.ZA))
        dCOMM.Parameters.AddWithValue("@ZAth", StrFld(mZREPORT6.ZAth))
        dCOMM.Parameters.AddWithValue("@REOFF", StrFld(mZREPORT6.REOFF))
        dCOMM.Parameters.AddWithValue("@GESOFF", StrFld(mZREPORT6.GESOFF))
        dCOMM.Parameters.AddWithValue("@MWSTDIFF", StrFld(mZREPORT6.MWSTDIFF))
        ' BTVGP and BTVGK are bound here, between MWSTDIFF and the dates, to match their position
        ' in the column list rather than their declaration order in the class.
        dCOMM.Parameters.AddWithValue("@BTVGP", StrFld(mZREPORT6.BTVGP))
        dCOMM.Parameters.AddWithValue("@BTVGK", StrFld(mZREPORT6.BTVGK))
        dCOMM.Parameters.AddWithValue("@DatumVertrag", If(mZREPORT6.Datumvertrag, ""))
        dCOMM.Parameters.AddWithValue("@DatumUnterschrift", If(mZREPORT6.DatumUnterschrift, ""))
        dCOMM.Parameters.AddWithValue("@DatumÜbergabe", If(mZREPORT6.DatumÜbergabe, ""))
        dCOMM.Parameters.AddWithValue("@Bemerkungen", If(mZREPORT6.Bemerkungen, ""))
        ' A False from OleCommand is returned directly, and this method shows no message for that
        ' case.
        If Not OleCommand(dCOMM, "ZREPORT6") Then Return False
        Return True
' Reached only through a runtime error, because the success path has already returned above.
l0:     'Fehlerbehandlung
        ' A duplicate-key error, recognised from the error text by DupKeyError, gets its own
        ' message saying a record with this key already exists; any other error shows its number
        ' and description.
        If DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden",
            MsgBoxStyle.Critical,
            "Fehler in Insert ZREPORT6")
            Return False
        End If
        'Unbehandelter Fehler
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description,
        MsgBoxStyle.Critical,
        "Fehler in Insert ZREPORT6")
        ' Both error branches return False, so callers cannot tell a duplicate key from another
        ' failure by the result alone.
        Return False
    End Function

    ''' <summary>
    ''' Each property only reads or writes its backing field with no validation or conversion; null
    ''' handling for the insert happens in Insert_ZREPORT6.
    ''' </summary>
    Public Property PJprojektnr() As Long
        Get
            Return mPJprojektnr
        End Get
        Set
            mPJprojektnr = Value
        End Set
    End Property

    Public Property Tops() As String
        Get
            Return mTops
        End Get
        Set
            mTops = Value
        End Set
    End Property

    Public Property Kaeufer() As String
        Get
            Return mKaeufer
        End Get
        Set
            mKaeufer = Value
        End Set
    End Property

    Public Property TopTG() As String
        Get
            Return mTopTG
        End Get
        Set
            mTopTG = Value
        End Set
    End Property

    Public Property VTRn() As Decimal
        Get
            Return mVTRn
        End Get
        Set
            mVTRn = Value
        End Set
    End Property

    Public Property VTRu() As Decimal
        Get
            Return mVTRu
        End Get
        Set
            mVTRu = Value
        End Set
    End Property

    Public Property VTR() As Decimal
        Get
            Return mVTR
        End Get
        Set
            mVTR = Value
        End Set
    End Property

    Public Property MEP() As Decimal
        Get
            Return mMEP
        End Get
        Set
            mMEP = Value
        End Set
    End Property

    Public Property MIP() As Decimal
        Get
            Return mMIP
        End Get
        Set
            mMIP = Value
        End Set
    End Property

    Public Property GES() As Decimal
        Get
            Return mGES
        End Get
        Set
            mGES = Value
        End Set
    End Property

    Public Property RE() As Decimal
        Get
            Return mRE
        End Get
        Set
            mRE = Value
        End Set
    End Property

    Public Property ZA() As Decimal
        Get
            Return mZA
        End Get
        Set
            mZA = Value
        End Set
    End Property

    Public Property ZAth() As Decimal
        Get
            Return mZAth
        End Get
        Set
            mZAth = Value
        End Set
    End Property

    Public Property REOFF() As Decimal
        Get
            Return mREOFF
        End Get
        Set
            mREOFF = Value
        End Set
    End Property

    Public Property GESOFF() As Decimal
        Get
            Return mGESOFF
        End Get
        Set
            mGESOFF = Value
        End Set
    End Property

    Public Property MWSTDIFF() As Decimal
        Get
            Return mMWSTDIFF
        End Get
        Set
            mMWSTDIFF = Value
        End Set
    End Property

    ''' <summary>
    ''' The property name differs in case from the column DatumVertrag; Visual Basic ignores case in
    ''' identifiers, and the insert binds by position anyway.
    ''' </summary>
    Public Property Datumvertrag() As String
        Get
            Return mDatumVertrag
        End Get
        Set
            mDatumVertrag = Value
        End Set
    End Property

    Public Property DatumUnterschrift() As String
        Get
            Return mDatumUnterschrift
        End Get
        Set
            mDatumUnterschrift = Value
        End Set
    End Property

    Public Property DatumÜbergabe() As String
        Get
            Return mDatumÜbergabe
        End Get
        Set
            mDatumÜbergabe = Value
        End Set
    End Property

    Public Property Bemerkungen() As String
        Get
            Return mBemerkungen
        End Get
        Set
            mBemerkungen = Value
        End Set
    End Property

    ''' <summary>
    ''' BTVGP and BTVGK are declared last in the class, but the insert binds them before the date
    ''' columns.
    ''' </summary>
    Public Property BTVGP() As Decimal
        Get
            Return mBTVGP
        End Get
        Set
            mBTVGP = Value
        End Set
    End Property

    Public Property BTVGK() As Decimal
        Get
            Return mBTVGK
        End Get
        Set
            mBTVGK = Value
        End Set
    End Property

End Class
