Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Holds one report row per housing unit and writes it with Insert_ZREPORT11. The properties check
''' no ranges or lengths, so values reach the database exactly as set.
''' </summary>
Public Class ZREPORT11
    ''' <summary>
    ''' All fields start at their type defaults: strings as Nothing, numbers as 0 and mTOPwbf as
    ''' False. An unset text field therefore reaches the insert as an empty string through Txt, and
    ''' an unset number reaches it as 0, never as null.
    ''' </summary>
    Private mPJprojektnr As Long
    Private mPJname As String ' Projektbezeichnung
    Private mPJkurzzeichen As String
    Private mPJwbf As Decimal
    Private mPJwbfmax As Decimal
    Private mTOPeinheitennr As String  ' Top-Nummer
    Private mTOPeinheitenart As String ' Top-Art
    Private mEinheitenart As String ' Wohnung, Garage, ...
    Private mGeschoss As String ' EG, ...., MG1
    Private mTOPzimmer As Decimal
    Private mTOPnutzflaeche As Decimal
    Private mTOPwohnflaeche As Decimal
    Private mTOPgarten As Decimal
    Private mTOPbalkon As Decimal
    Private mTOPterasse As Decimal
    Private mTOPkellerabteil As Decimal
    Private mTOPvkISTbrutto As Decimal
    Private mTOPvkISTnetto As Decimal
    Private mTOPvkISTmwst As Decimal
    Private mWBF As Decimal
    ''' <summary>
    ''' Stored as Boolean, but the TOPwbf property reads and writes it as Integer. Any value passed
    ''' in is reduced to True or False, so only the information "zero or not" survives.
    ''' </summary>
    Private mTOPwbf As Boolean
    Private mTOPwbfB As Decimal
    ''' <summary>
    ''' An Integer, so it is bound as a 32-bit integer, not as a decimal like most numeric columns
    ''' here.
    ''' </summary>
    Private mVerkauft As Integer
    Private mKäufer As String
    Private mInvestor As Integer
    Private mGB As Decimal
    Private mGBv As Decimal
    Private mGBi As Decimal
    Private mM2v As Decimal
    Private mM2i As Decimal
    Private mEURv As Decimal
    Private mEURi As Decimal
    Private mTOPnutzwert As Decimal
    Private mTOPvkpreisbrutto As Decimal
    Private mMehrMinder As Decimal
    Private mErtragsanteil As Decimal
    Private mVSTP As Decimal
    Private mVST As Decimal
    Private mMWSTP As Decimal
    Private mMWST As Decimal
    Private mKostenanteil As Decimal
    Private mRohanteil As Decimal
    Private mRohanteilUebg As Decimal
    Private mGrundanteil As Decimal
    ''' <summary>
    ''' Both contract and handover dates are kept as strings and sent as text, with no date parsing.
    ''' Whatever format the caller sets is what the database receives.
    ''' </summary>
    Private mDatVertrag As String
    Private mDatUebergabe As String
    ''' <summary>
    ''' The field is cased mEinheitenSort and the property Einheitensort. Visual Basic names are
    ''' case-insensitive, and only the property name appears in the insert code.
    ''' </summary>
    Private mEinheitenSort As String
    Private mTOPvkpreisnetto As Decimal
    Private mRechtsgebuehren As Decimal
    Private mTausendstel As Decimal
    Private mVertSchlHK As Decimal
    Private mVertSchlHKart As String
    Private mTOPbaulos As String
    Private mTOPehstatus As String
    Private mKVKpar40ra As String
    Private mTOPbemerkung As String
    Private mPlanUebergabe As String
    Private mHrlgBis As String
    Private mARSRbeleg As String
    ''' <summary>
    ''' Another date-like value held as a string. It is sent as text like the other date fields.
    ''' </summary>
    Private mSelDatum As String

    ''' <summary>
    ''' Writes the values of the passed object, not of this instance, as one new ZREPORT11 row.
    ''' Returns True on success and False after a failed command or any error. Errors raised inside
    ''' are shown to the user by message box here.
    ''' </summary>
    Public Function Insert_ZREPORT11(mZREPORT11 As ZREPORT11) As Boolean
        ' Any error from Replace_Az through OleCommand jumps to L0, and no statement after the
        ' failing one runs.
        On Error GoTo L0
        ' Replace_Az changes the passed object in place, so the caller's Käufer keeps the replaced
        ' quotes even when the insert fails. Its return value is the same object and is not used
        ' here.
        Replace_Az(mZREPORT11)
        ' The command object is created only after the SQL text is complete, because its
        ' constructor takes that text.
        Dim cmd As OleDb.OleDbCommand
        ' OleDb binds "?" placeholders by position only. This column list, the placeholders and
        ' the AddWithValue calls below must stay in the same order, and there are 61 of each.
        ' Adding a column means adding a name here, a "?" below and a parameter at the matching
        ' position.
        Dim sql As String = "INSERT INTO ZREPORT11 " & _
                            "(ReportUser, PJprojektnr, PJname, PJkurzzeichen, PJwbf, PJwbfmax, " & _
                            "TOPeinheitennr, Einheitensort, TOPeinheitenart, Einheitenart, Geschoss, " & _
                            "TOPzimmer, TOPwohnflaeche, TOPnutzflaeche, TOPgarten, TOPbalkon, " & _
                            "TOPterasse, TOPkellerabteil, TOPvkISTbrutto, TOPvkISTnetto, " & _
                            "TOPvkISTmwst, WBF, TOPwbf, TOPwbfB, verkauft, Käufer, Investor, GB, " & _
                            "GBv, GBi, M2v, M2i, EURv, EURi, TOPnutzwert, TOPvkpreisbrutto, TOPvkpreisnetto, " & _
                            "MehrMinder, Rechtsgebuehren, Ertragsanteil, " & _
                            "VSTP, VST, MWSTP, MWST, Kostenanteil, Rohanteil, TOPbaulos, TOPehstatus, " & _
                            "KVKpar40ra, TOPbemerkung, PlanUebergabe, HrlgBis, ARSRbeleg, SelDatum, " & _
                            "RohanteilUebg, Grundanteil, Tausendstel, VertSchlHK, VertSchlHKart, DatVertrag, DatUebergabe) " & _
                            "VALUES " & _
                            "(?, ?, ?, ?, ?, ?, " & _
                            "?, ?, ?, ?, ?, " & _
                            "?, ?, ?, ?, ?, " & _
                            "?, ?, ?, ?, " & _
                            "?, ?, ?, ?, ?, ?, ?, ?, " & _
                            "?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                            "?, ?, ?, " & _
                            "?, ?, ?, ?, ?, ?, ?, ?, " & _
                            "?, ?, ?, ?, ?, ?, " & _
                            "?, ?, ?, ?, ?, ?, ?)"
        ' The command runs on the shared connection in gCnn. This method neither opens nor closes
        ' that connection itself.
        cmd = New OleDb.OleDbCommand(sql, gCnn)
        ' The "@..." names are only labels, which is why "@Kaeufer" can feed the Käufer column.
        ' Moving a line changes which column gets the value, whatever its name says.
        With cmd.Parameters
            ' The user column is taken from gWinUser, not from the passed object, so every row is
            ' stamped with the Windows user running the insert.
            .AddWithValue("@ReportUser", Txt(gWinUser))
            ' The project number is a Long, so it is bound as a 64-bit integer.
            .AddWithValue("@PJprojektnr", mZREPORT11.PJprojektnr)
            ' Each String value is wrapped in Txt, so an unset name is stored as an empty string
            ' rather than null.
            .AddWithValue("@PJname", Txt(mZREPORT11.PJname))
            .AddWithValue("@PJkurzzeichen", Txt(mZREPORT11.PJkurzzeichen))
            ' Decimal values go in unchanged, and AddWithValue infers a decimal parameter type
            ' from them. An unset amount is bound as 0.
            .AddWithValue("@PJwbf", mZREPORT11.PJwbf)
            .AddWithValue("@PJwbfmax", mZREPORT11.PJwbfmax)
            ' The unit number is text, so a value such as "007" keeps its leading zeros.
            .AddWithValue("@TOPeinheitennr", Txt(mZREPORT11.TOPeinheitennr))
            ' The sort key comes right after the unit number in both the column list and the
            ' parameter list, even though its field is declared much later. Only the order of the
            ' parameters relative to the placeholders matters.
            .AddWithValue("@Einheitensort", Txt(mZREPORT11.Einheitensort))
            .AddWithValue("@TOPeinheitenart", Txt(mZREPORT11.TOPeinheitenart))
            .AddWithValue("@Einheitenart", Txt(mZREPORT11.Einheitenart))
            .AddWithValue("@Geschoss", Txt(mZREPORT11.Geschoss))
            ' The room count is a Decimal, so a value like 2.5 is stored as given.
            .AddWithValue("@TOPzimmer", mZREPORT11.TOPzimmer)
            ' Living area comes before usable area here and in the column list, the reverse of the
            ' field declarations. Swapping only one of the two lists would put each area into the
            ' other column.
            .AddWithValue("@TOPwohnflaeche", mZREPORT11.TOPwohnflaeche)
            .AddWithValue("@TOPnutzflaeche", mZREPORT11.TOPnutzflaeche)
            .AddWithValue("@TOPgarten", mZREPORT11.TOPgarten)
            .AddWithValue("@TOPbalkon", mZREPORT11.TOPbalkon)
            .AddWithValue("@TOPterasse", mZREPORT11.TOPterasse)
            .AddWithValue("@TOPkellerabteil", mZREPORT11.TOPkellerabteil)
            .AddWithValue("@TOPvkISTbrutto", mZREPORT11.TOPvkISTbrutto)
            .AddWithValue("@TOPvkISTnetto", mZREPORT11.TOPvkISTnetto)
            .AddWithValue("@TOPvkISTmwst", mZREPORT11.TOPvkISTmwst)
            .AddWithValue("@WBF", mZREPORT11.WBF)
            ' This value passes through the Integer property over a Boolean field, so it is bound
            ' as 0 or -1. For example, setting TOPwbf to 1 binds -1.
            .AddWithValue("@TOPwbf", mZREPORT11.TOPwbf)
            .AddWithValue("@TOPwbfB", mZREPORT11.TOPwbfB)
            ' Bound as a 32-bit integer because the property is Integer.
            .AddWithValue("@verkauft", mZREPORT11.Verkauft)
            ' By this point Replace_Az has already rewritten the buyer text, so any double quotes
            ' arrive here as single quotes.
            .AddWithValue("@Kaeufer", Txt(mZREPORT11.Käufer))
            ' Investor is also an Integer, so it is bound as a 32-bit integer like verkauft.
            .AddWithValue("@Investor", mZREPORT11.Investor)
            .AddWithValue("@GB", mZREPORT11.GB)
            .AddWithValue("@GBv", mZREPORT11.GBv)
            .AddWithValue("@GBi", mZREPORT11.GBi)
            .AddWithValue("@M2v", mZREPORT11.M2v)
            .AddWithValue("@M2i", mZREPORT11.M2i)
            .AddWithValue("@EURv", mZREPORT11.EURv)
            .AddWithValue("@EURi", mZREPORT11.EURi)
            .AddWithValue("@TOPnutzwert", mZREPORT11.TOPnutzwert)
            .AddWithValue("@TOPvkpreisbrutto", mZREPORT11.TOPvkpreisbrutto)
            ' The net price follows the gross price in both lists, matching its column position
            ' rather than its field position.
            .AddWithValue("@TOPvkpreisnetto", mZREPORT11.TOPvkpreisnetto)
            .AddWithValue("@MehrMinder", mZREPORT11.MehrMinder)
            .AddWithValue("@Rechtsgebuehren", mZREPORT11.Rechtsgebuehren)
            .AddWithValue("@Ertragsanteil", mZREPORT11.Ertragsanteil)
            .AddWithValue("@VSTP", mZREPORT11.VSTP)
            .AddWithValue("@VST", mZREPORT11.VST)
            .AddWithValue("@MWSTP", mZREPORT11.MWSTP)
            .AddWithValue("@MWST", mZREPORT11.MWST)
            .AddWithValue("@Kostenanteil", mZREPORT11.Kostenanteil)
            .AddWithValue("@Rohanteil", mZREPORT11.Rohanteil)
            ' The text fields from here to SelDatum keep the same contiguous order in the column
            ' list. Each one becomes "" when unset.
            .AddWithValue("@TOPbaulos", Txt(mZREPORT11.TOPbaulos))
            .AddWithValue("@TOPehstatus", Txt(mZREPORT11.TOPehstatus))
            .AddWithValue("@KVKpar40ra", Txt(mZREPORT11.KVKpar40ra))
            .AddWithValue("@TOPbemerkung", Txt(mZREPORT11.TOPbemerkung))
            .AddWithValue("@PlanUebergabe", Txt(mZREPORT11.PlanUebergabe))
            .AddWithValue("@HrlgBis", Txt(mZREPORT11.HrlgBis))
            .AddWithValue("@ARSRbeleg", Txt(mZREPORT11.ARSRbeleg))
            .AddWithValue("@SelDatum", Txt(mZREPORT11.SelDatum))
            ' RohanteilUebg sits after SelDatum in both lists, not next to Rohanteil. Inserting a
            ' column near Rohanteil must respect this placement.
            .AddWithValue("@RohanteilUebg", mZREPORT11.RohanteilUebg)
            .AddWithValue("@Grundanteil", mZREPORT11.Grundanteil)
            .AddWithValue("@Tausendstel", mZREPORT11.Tausendstel)
            ' VertSchlHK is a Decimal, while the key type that follows is text.
            .AddWithValue("@VertSchlHK", mZREPORT11.VertSchlHK)
            ' Reads the field directly; the VertSchlHKart property returns the same field, so the
            ' value is identical.
            .AddWithValue("@VertSchlHKart", Txt(mZREPORT11.mVertSchlHKart))
            ' The date text is passed as is, so an unset contract date is stored as "" and not as
            ' null.
            .AddWithValue("@DatVertrag", Txt(mZREPORT11.DatVertrag))
            ' This is the last parameter and matches the last "?" and the last column,
            ' DatUebergabe. A count mismatch between the three lists shows up as an error from the
            ' command.
            .AddWithValue("@DatUebergabe", Txt(mZREPORT11.DatUebergabe))
        End With

        ' A False from OleCommand ends with False here and does not reach the message boxes at L0.
        If OleCommand(cmd, "ZREPORT11") = False Then Return False

        ' This Return keeps a successful insert from falling through into the handler at L0.
        Return True
' This label is reached only through On Error. Err still holds the error that caused the jump, so
' both branches below read its details.
L0:
        ' A duplicate is recognized only from the error description text, through DupKeyError. Any
        ' other error shows its number and description instead. Both paths return False, so a
        ' caller cannot tell a duplicate from another failure by the result alone.
        If DupKeyError(Err.Description) Then
            ' The text tells the user that a record with this key already exists. The Critical
            ' style blocks until the message is closed, and only then does the function return.
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", _
                   MsgBoxStyle.Critical, "Fehler in Insert ZREPORT11")
        Else
            ' The & operator turns Err.Number into text, so the message reads "Fehler: " followed
            ' by the number, a dash and the description.
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, _
                   MsgBoxStyle.Critical, "Fehler in Insert ZREPORT11")
        End If
        ' Both error branches end here. Nothing is retried, and the caller receives only False.
        Return False
    End Function

    ''' <summary>
    ''' Returns "" for Nothing, so an unset text field reaches the database as an empty string
    ''' instead of null. Every String parameter in the insert goes through this.
    ''' </summary>
    Private Function Txt(value As String) As String
        ' The two-argument If returns value unless it is Nothing. An empty string stays empty, and
        ' Nothing becomes "".
        Return If(value, "")
    End Function

    ''' <summary>
    ''' ZREPORT11 is a class, so the parameter refers to the caller's object, and the assignment
    ''' inside changes that object directly.
    ''' </summary>
    Private Function Replace_Az(mZREPORT11 As ZREPORT11) As ZREPORT11
        ' Every double quote becomes a single quote, e.g. A "B" C is stored as A 'B' C.
        mZREPORT11.Käufer = Replace(mZREPORT11.Käufer, Chr(34), Chr(39)) ' " in '
        ' Returning the same reference allows chained use, but Insert_ZREPORT11 ignores it.
        Return mZREPORT11
    End Function

    ''' <summary>
    ''' Every property here is a plain getter and setter over its field, with no conversion except
    ''' TOPwbf.
    ''' </summary>
    Public Property PJprojektnr() As Long
        Get
            ' Assigning to the property name sets the Get result, the Visual Basic equivalent of
            ' Return mPJprojektnr.
            PJprojektnr = mPJprojektnr
        End Get
        Set(ByVal value As Long)
            mPJprojektnr = value
        End Set
    End Property

    Public Property PJname() As String
        Get
            PJname = mPJname
        End Get
        Set(ByVal value As String)
            mPJname = value
        End Set
    End Property

    Public Property PJkurzzeichen() As String
        Get
            PJkurzzeichen = mPJkurzzeichen
        End Get
        Set(ByVal value As String)
            mPJkurzzeichen = value
        End Set
    End Property

    Public Property PJwbf() As Decimal
        Get
            PJwbf = mPJwbf
        End Get
        Set(ByVal value As Decimal)
            mPJwbf = value
        End Set
    End Property

    Public Property PJwbfmax() As Decimal
        Get
            PJwbfmax = mPJwbfmax
        End Get
        Set(ByVal value As Decimal)
            mPJwbfmax = value
        End Set
    End Property

    Public Property TOPeinheitennr() As String
        Get
            TOPeinheitennr = mTOPeinheitennr
        End Get
        Set(ByVal value As String)
            mTOPeinheitennr = value
        End Set
    End Property

    Public Property TOPeinheitenart() As String
        Get
            TOPeinheitenart = mTOPeinheitenart
        End Get
        Set(ByVal value As String)
            mTOPeinheitenart = value
        End Set
    End Property

    Public Property Einheitenart() As String
        Get
            Einheitenart = mEinheitenart
        End Get
        Set(ByVal value As String)
            mEinheitenart = value
        End Set
    End Property

    Public Property Geschoss() As String
        Get
            Geschoss = mGeschoss
        End Get
        Set(ByVal value As String)
            mGeschoss = value
        End Set
    End Property

    Public Property TOPzimmer() As Decimal
        Get
            TOPzimmer = mTOPzimmer
        End Get
        Set(ByVal value As Decimal)
            mTOPzimmer = value
        End Set
    End Property

    Public Property TOPwohnflaeche() As Decimal
        Get
            TOPwohnflaeche = mTOPwohnflaeche
        End Get
        Set(ByVal value As Decimal)
            mTOPwohnflaeche = value
        End Set
    End Property

    Public Property TOPnutzflaeche() As Decimal
        Get
            TOPnutzflaeche = mTOPnutzflaeche
        End Get
        Set(ByVal value As Decimal)
            mTOPnutzflaeche = value
        End Set
    End Property

    Public Property TOPterasse() As Decimal
        Get
            TOPterasse = mTOPterasse
        End Get
        Set(ByVal value As Decimal)
            mTOPterasse = value
        End Set
    End Property

    Public Property TOPbalkon() As Decimal
        Get
            TOPbalkon = mTOPbalkon
        End Get
        Set(ByVal value As Decimal)
            mTOPbalkon = value
        End Set
    End Property

    Public Property TOPgarten() As Decimal
        Get
            TOPgarten = mTOPgarten
        End Get
        Set(ByVal value As Decimal)
            mTOPgarten = value
        End Set
    End Property

    Public Property TOPkellerabteil() As Decimal
        Get
            TOPkellerabteil = mTOPkellerabteil
        End Get
        Set(ByVal value As Decimal)
            mTOPkellerabteil = value
        End Set
    End Property

    Public Property TOPvkISTbrutto() As Decimal
        Get
            TOPvkISTbrutto = mTOPvkISTbrutto
        End Get
        Set(ByVal value As Decimal)
            mTOPvkISTbrutto = value
        End Set
    End Property

    Public Property TOPvkISTnetto() As Decimal
        Get
            TOPvkISTnetto = mTOPvkISTnetto
        End Get
        Set(ByVal value As Decimal)
            mTOPvkISTnetto = value
        End Set
    End Property

    Public Property TOPvkISTmwst() As Decimal
        Get
            TOPvkISTmwst = mTOPvkISTmwst
        End Get
        Set(ByVal value As Decimal)
            mTOPvkISTmwst = value
        End Set
    End Property

    Public Property WBF() As Decimal
        Get
            WBF = mWBF
        End Get
        Set(ByVal value As Decimal)
            mWBF = value
        End Set
    End Property

    ''' <summary>
    ''' The property is Integer while mTOPwbf is Boolean. Visual Basic converts implicitly in both
    ''' directions, so the value does not round-trip. Setting 0 reads back 0, and setting 1 or 5
    ''' reads back -1.
    ''' </summary>
    Public Property TOPwbf() As Integer
        Get
            TOPwbf = mTOPwbf
        End Get
        Set(ByVal value As Integer)
            ' An Integer assigned to a Boolean becomes False for 0 and True for any other value.
            mTOPwbf = value
        End Set
    End Property

    Public Property TOPwbfB() As Decimal
        Get
            TOPwbfB = mTOPwbfB
        End Get
        Set(ByVal value As Decimal)
            mTOPwbfB = value
        End Set
    End Property

    Public Property Verkauft() As Integer
        Get
            Verkauft = mVerkauft
        End Get
        Set(ByVal value As Integer)
            mVerkauft = value
        End Set
    End Property

    ''' <summary>
    ''' Insert_ZREPORT11 rewrites this value through Replace_Az, so reading it after an insert call
    ''' can return a changed string.
    ''' </summary>
    Public Property Käufer() As String
        Get
            Käufer = mKäufer
        End Get
        Set(ByVal value As String)
            mKäufer = value
        End Set
    End Property

    Public Property Investor() As Integer
        Get
            Investor = mInvestor
        End Get
        Set(ByVal value As Integer)
            mInvestor = value
        End Set
    End Property

    Public Property GB() As Decimal
        Get
            GB = mGB
        End Get
        Set(ByVal value As Decimal)
            mGB = value
        End Set
    End Property

    Public Property GBv() As Decimal
        Get
            GBv = mGBv
        End Get
        Set(ByVal value As Decimal)
            mGBv = value
        End Set
    End Property

    Public Property GBi() As Decimal
        Get
            GBi = mGBi
        End Get
        Set(ByVal value As Decimal)
            mGBi = value
        End Set
    End Property

    Public Property M2v() As Decimal
        Get
            M2v = mM2v
        End Get
        Set(ByVal value As Decimal)
            mM2v = value
        End Set
    End Property

    Public Property M2i() As Decimal
        Get
            M2i = mM2i
        End Get
        Set(ByVal value As Decimal)
            mM2i = value
        End Set
    End Property

    Public Property EURv() As Decimal
        Get
            EURv = mEURv
        End Get
        Set(ByVal value As Decimal)
            mEURv = value
        End Set
    End Property

    Public Property EURi() As Decimal
        Get
            EURi = mEURi
        End Get
        Set(ByVal value As Decimal)
            mEURi = value
        End Set
    End Property

    Public Property TOPnutzwert() As Decimal
        Get
            TOPnutzwert = mTOPnutzwert
        End Get
        Set(ByVal value As Decimal)
            mTOPnutzwert = value
        End Set
    End Property

    Public Property TOPvkpreisbrutto() As Decimal
        Get
            TOPvkpreisbrutto = mTOPvkpreisbrutto
        End Get
        Set(ByVal value As Decimal)
            mTOPvkpreisbrutto = value
        End Set
    End Property

    Public Property MehrMinder() As Decimal
        Get
            MehrMinder = mMehrMinder
        End Get
        Set(ByVal value As Decimal)
            mMehrMinder = value
        End Set
    End Property

    Public Property Ertragsanteil() As Decimal
        Get
            Ertragsanteil = mErtragsanteil
        End Get
        Set(ByVal value As Decimal)
            mErtragsanteil = value
        End Set
    End Property

    Public Property VSTP() As Decimal
        Get
            VSTP = mVSTP
        End Get
        Set(ByVal value As Decimal)
            mVSTP = value
        End Set
    End Property

    Public Property VST() As Decimal
        Get
            VST = mVST
        End Get
        Set(ByVal value As Decimal)
            mVST = value
        End Set
    End Property

    Public Property MWSTP() As Decimal
        Get
            MWSTP = mMWSTP
        End Get
        Set(ByVal value As Decimal)
            mMWSTP = value
        End Set
    End Property

    Public Property MWST() As Decimal
        Get
            MWST = mMWST
        End Get
        Set(ByVal value As Decimal)
            mMWST = value
        End Set
    End Property

    Public Property Kostenanteil() As Decimal
        Get
            Kostenanteil = mKostenanteil
        End Get
        Set(ByVal value As Decimal)
            mKostenanteil = value
        End Set
    End Property

    Public Property Rohanteil() As Decimal
        Get
            Rohanteil = mRohanteil
        End Get
        Set(ByVal value As Decimal)
            mRohanteil = value
        End Set
    End Property

    Public Property RohanteilUebg() As Decimal
        Get
            RohanteilUebg = mRohanteilUebg
        End Get
        Set(ByVal value As Decimal)
            mRohanteilUebg = value
        End Set
    End Property

    Public Property Grundanteil() As Decimal
        Get
            Grundanteil = mGrundanteil
        End Get
        Set(ByVal value As Decimal)
            mGrundanteil = value
        End Set
    End Property

    Public Property DatVertrag() As String
        Get
            DatVertrag = mDatVertrag
        End Get
        Set(ByVal value As String)
            mDatVertrag = value
        End Set
    End Property

    Public Property DatUebergabe() As String
        Get
            DatUebergabe = mDatUebergabe
        End Get
        Set(ByVal value As String)
            mDatUebergabe = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the sort key text, which Insert_ZREPORT11 sends as text just after the unit number.
    ''' </summary>
    Public Property Einheitensort() As String
        Get
            Einheitensort = mEinheitenSort
        End Get
        Set(ByVal value As String)
            mEinheitenSort = value
        End Set
    End Property

    Public Property TOPvkpreisnetto() As Decimal
        Get
            TOPvkpreisnetto = mTOPvkpreisnetto
        End Get
        Set(ByVal value As Decimal)
            mTOPvkpreisnetto = value
        End Set
    End Property

    Public Property Rechtsgebuehren() As Decimal
        Get
            Rechtsgebuehren = mRechtsgebuehren
        End Get
        Set(ByVal value As Decimal)
            mRechtsgebuehren = value
        End Set
    End Property

    Public Property Tausendstel() As Decimal
        Get
            Tausendstel = mTausendstel
        End Get
        Set(ByVal value As Decimal)
            mTausendstel = value
        End Set
    End Property

    Public Property VertSchlHK() As Decimal
        Get
            VertSchlHK = mVertSchlHK
        End Get
        Set(ByVal value As Decimal)
            mVertSchlHK = value
        End Set
    End Property

    ''' <summary>
    ''' The insert reads mVertSchlHKart directly instead of going through this property, so any
    ''' logic added to the getter would not reach the database.
    ''' </summary>
    Public Property VertSchlHKart() As String
        Get
            VertSchlHKart = mVertSchlHKart
        End Get
        Set(ByVal value As String)
            mVertSchlHKart = value
        End Set
    End Property

    Public Property TOPbaulos() As String
        Get
            TOPbaulos = mTOPbaulos
        End Get
        Set(ByVal value As String)
            mTOPbaulos = value
        End Set
    End Property

    Public Property TOPehstatus() As String
        Get
            TOPehstatus = mTOPehstatus
        End Get
        Set(ByVal value As String)
            mTOPehstatus = value
        End Set
    End Property

    Public Property KVKpar40ra() As String
        Get
            KVKpar40ra = mKVKpar40ra
        End Get
        Set(ByVal value As String)
            mKVKpar40ra = value
        End Set
    End Property

    Public Property TOPbemerkung() As String
        Get
            TOPbemerkung = mTOPbemerkung
        End Get
        Set(ByVal value As String)
            mTOPbemerkung = value
        End Set
    End Property

    Public Property PlanUebergabe() As String
        Get
            PlanUebergabe = mPlanUebergabe
        End Get
        Set(ByVal value As String)
            mPlanUebergabe = value
        End Set
    End Property

    Public Property HrlgBis() As String
        Get
            HrlgBis = mHrlgBis
        End Get
        Set(ByVal value As String)
            mHrlgBis = value
        End Set
    End Property

    Public Property ARSRbeleg() As String
        Get
            ARSRbeleg = mARSRbeleg
        End Get
        Set(ByVal value As String)
            mARSRbeleg = value
        End Set
    End Property

    ''' <summary>
    ''' Insert_ZREPORT11 sends this text, like every other string property, through Txt before
    ''' binding.
    ''' </summary>
    Public Property SelDatum() As String
        Get
            SelDatum = mSelDatum
        End Get
        Set(ByVal value As String)
            mSelDatum = value
        End Set
    End Property

End Class
