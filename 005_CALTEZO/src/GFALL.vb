' Holds one GFALL row in memory and moves it to and from the GFALL table over the shared OleDb
' connection syKonstanten.gCnn. Read_GFALL fills a new instance from the row plus its
' GFALL_VORLAGE description. Update_GFALL rereads the stored row so CheckAEDA can compare change
' stamps, rewrites every column and keeps the GFALL_MG link in step with GFmangelId. Insert_GFALL
' fills creation and change stamps first, while the narrow Update_ methods touch one column each
' and skip those stamps. Strings go in as positional parameters; numbers and dates are spliced
' into the SQL text between gAZ.
Imports GCON

Public Class GFALL
    ''' <summary>
    ''' Record key: every WHERE clause in this class selects on it, and Insert_GFALL writes it as
    ''' given, so the caller must set it before inserting.
    ''' </summary>
    Private mGFgfnummer As Long
    Private mGFgfvorlagenr As Long
    Private mGFkvertragsnr As Long
    Private mGFwvertragsnr As Long
    Private mGFmvertragsnr As Long
    Private mGFerposnr As Long
    Private mGFeinheitennr As String
    Private mGFbezeichnung As String
    Private mGFbemerkung As String
    Private mGFdatum As Date
    Private mGFwvdatum As Date
    Private mGFsortierung As String
    Private mGFprojektnr As Long
    Private mGFkategorie As String
    Private mGFstatus As String
    ''' <summary>
    ''' Its GFALL_MG link is kept in step with this value: Insert_GFALL adds a link when it is above
    ''' 0, and Update_GFALL rewrites the link when the stored value differs.
    ''' </summary>
    Private mGFmangelId As Long
    Private mGFfiletype As String
    Private mGFbenutzerFuer As String
    Private mGFlink As String
    ''' <summary>
    ''' Read and written like the other strings but left untouched by Replace_Az.
    ''' </summary>
    Private mGFvertraulich As String
    Private mGFvbez As String
    Private mGFklasse As String
    ''' <summary>
    ''' Document counter that only Update_GFALL_Docs writes; Insert_GFALL and Update_GFALL leave the
    ''' column out, so a full update keeps the stored count.
    ''' </summary>
    Private mGFDocs As Long
    ''' <summary>
    ''' Insert_GFALL and Update_GFALL turn any value other than "*" (Nothing included) into a single
    ''' space, so the column holds only "*" or " " after either.
    ''' </summary>
    Private mGFloek As String
    ''' <summary>
    ''' Change stamp: Update_GFALL writes Now() here, and CheckAEDA compares the stored value with
    ''' the one the caller still holds.
    ''' </summary>
    Private mGFaeda As Date
    Private mGFaeuser As String
    ''' <summary>
    ''' Creation stamp: Insert_GFALL sets it to Now() when it is unset or 1/1/1900, and Update_GFALL
    ''' writes back whatever the object carries.
    ''' </summary>
    Private mGFerda As Date
    Private mGFeruser As String
    Private mGFAart As String
    Private mGFAvorlage As String
    Private mGFAstoreid As Long
    Private mGFApgm As String
    ''' <summary>
    ''' Stored as Boolean but exposed as Integer by GFAjournal, so VB converts on each access.
    ''' </summary>
    Private mGFAjournal As Boolean

    ''' <summary>
    ''' Values that belong to other tables; in this class only Read_GFALL fills one of them,
    ''' _GVLbezeichnung, via its LEFT JOIN.
    ''' </summary>
    Private m_GVLbezeichnung As String
    Private m_GFVsort As String

    Private m_PJkurzzeichen As String
    Private m_PJname As String
    Private m_TMNid As Long

    Public Property GFgfnummer() As Long
        Get
            Return mGFgfnummer
        End Get
        Set(ByVal value As Long)
            mGFgfnummer = value
        End Set
    End Property
    Public Property GFgfvorlagenr() As Long
        Get
            Return mGFgfvorlagenr
        End Get
        Set(ByVal value As Long)
            mGFgfvorlagenr = value
        End Set
    End Property
    Public Property GFkvertragsnr() As Long
        Get
            Return mGFkvertragsnr
        End Get
        Set(ByVal value As Long)
            mGFkvertragsnr = value
        End Set
    End Property
    Public Property GFmvertragsnr() As Long
        Get
            Return mGFmvertragsnr
        End Get
        Set(ByVal value As Long)
            mGFmvertragsnr = value
        End Set
    End Property
    Public Property GFwvertragsnr() As Long
        Get
            Return mGFwvertragsnr
        End Get
        Set(ByVal value As Long)
            mGFwvertragsnr = value
        End Set
    End Property
    Public Property GFerposnr() As Long
        Get
            Return mGFerposnr
        End Get
        Set(ByVal value As Long)
            mGFerposnr = value
        End Set
    End Property
    Public Property GFeinheitennr() As String
        Get
            Return mGFeinheitennr
        End Get
        Set(ByVal value As String)
            mGFeinheitennr = value
        End Set
    End Property
    Public Property GFbezeichnung() As String
        Get
            Return mGFbezeichnung
        End Get
        Set(ByVal value As String)
            mGFbezeichnung = value
        End Set
    End Property
    Public Property GFbemerkung() As String
        Get
            Return mGFbemerkung
        End Get
        Set(ByVal value As String)
            mGFbemerkung = value
        End Set
    End Property
    Public Property GFdatum() As Date
        Get
            Return mGFdatum
        End Get
        Set(ByVal value As Date)
            mGFdatum = value
        End Set
    End Property
    Public Property GFwvdatum() As Date
        Get
            Return mGFwvdatum
        End Get
        Set(ByVal value As Date)
            mGFwvdatum = value
        End Set
    End Property
    Public Property GFsortierung() As String
        Get
            Return mGFsortierung
        End Get
        Set(ByVal value As String)
            mGFsortierung = value
        End Set
    End Property
    Public Property GFprojektnr() As Long
        Get
            Return mGFprojektnr
        End Get
        Set(ByVal value As Long)
            mGFprojektnr = value
        End Set
    End Property
    Public Property GFkategorie() As String
        Get
            Return mGFkategorie
        End Get
        Set(ByVal value As String)
            mGFkategorie = value
        End Set
    End Property
    Public Property GFstatus() As String
        Get
            Return mGFstatus
        End Get
        Set(ByVal value As String)
            mGFstatus = value
        End Set
    End Property
    Public Property GFmangelId() As Long
        Get
            Return mGFmangelId
        End Get
        Set(ByVal value As Long)
            mGFmangelId = value
        End Set
    End Property
    Public Property GFfiletype() As String
        Get
            Return mGFfiletype
        End Get
        Set(ByVal value As String)
            mGFfiletype = value
        End Set
    End Property
    Public Property GFbenutzerFuer() As String
        Get
            Return mGFbenutzerFuer
        End Get
        Set(ByVal value As String)
            mGFbenutzerFuer = value
        End Set
    End Property
    Public Property GFlink() As String
        Get
            Return mGFlink
        End Get
        Set(ByVal value As String)
            mGFlink = value
        End Set
    End Property
    Public Property GFvertraulich() As String
        Get
            Return mGFvertraulich
        End Get
        Set(ByVal value As String)
            mGFvertraulich = value
        End Set
    End Property
    Public Property GFvbez() As String
        Get
            Return mGFvbez
        End Get
        Set(ByVal value As String)
            mGFvbez = value
        End Set
    End Property
    Public Property GFklasse() As String
        Get
            Return mGFklasse
        End Get
        Set(ByVal value As String)
            mGFklasse = value
        End Set
    End Property
    Public Property GFloek() As String
        Get
            Return mGFloek
        End Get
        Set(ByVal value As String)
            mGFloek = value
        End Set
    End Property
    Public Property GFaeda() As Date
        Get
            Return mGFaeda
        End Get
        Set(ByVal value As Date)
            mGFaeda = value
        End Set
    End Property
    Public Property GFaeuser() As String
        Get
            Return mGFaeuser
        End Get
        Set(ByVal value As String)
            mGFaeuser = value
        End Set
    End Property
    Public Property GFerda() As Date
        Get
            Return mGFerda
        End Get
        Set(ByVal value As Date)
            mGFerda = value
        End Set
    End Property
    Public Property GFeruser() As String
        Get
            Return mGFeruser
        End Get
        Set(ByVal value As String)
            mGFeruser = value
        End Set
    End Property
    Public Property GFdocs() As Long
        Get
            Return mGFDocs
        End Get
        Set(ByVal value As Long)
            mGFDocs = value
        End Set
    End Property
    Public Property GFAart() As String
        Get
            Return mGFAart
        End Get
        Set(ByVal value As String)
            mGFAart = value
        End Set
    End Property
    Public Property GFAvorlage() As String
        Get
            Return mGFAvorlage
        End Get
        Set(ByVal value As String)
            mGFAvorlage = value
        End Set
    End Property
    Public Property GFAstoreid() As Long
        Get
            Return mGFAstoreid
        End Get
        Set(ByVal value As Long)
            mGFAstoreid = value
        End Set
    End Property
    Public Property GFApgm() As String
        Get
            Return mGFApgm
        End Get
        Set(ByVal value As String)
            mGFApgm = value
        End Set
    End Property
    ''' <summary>
    ''' The Integer view of a Boolean field: True reads as -1 and False as 0, and any nonzero value
    ''' sets True. Insert_GFALL and Update_GFALL splice this number into the SQL without gAZ.
    ''' </summary>
    Public Property GFAjournal() As Integer
        Get
            Return mGFAjournal
        End Get
        Set(ByVal value As Integer)
            mGFAjournal = value
        End Set
    End Property

    ' Felder aus anderen Files / Tabellen
    Public Property _GVLbezeichnung() As String
        Get
            Return m_GVLbezeichnung
        End Get
        Set(ByVal value As String)
            m_GVLbezeichnung = value
        End Set
    End Property

    Public Property _GFVsort() As String
        Get
            Return m_GFVsort
        End Get
        Set(ByVal value As String)
            m_GFVsort = value
        End Set
    End Property

    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal value As String)
            m_PJkurzzeichen = value
        End Set
    End Property

    Public Property _PJname() As String
        Get
            Return m_PJname
        End Get
        Set(ByVal value As String)
            m_PJname = value
        End Set
    End Property
    Public Property _TMNid() As Long
        Get
            Return m_TMNid
        End Get
        Set(ByVal value As Long)
            m_TMNid = value
        End Set
    End Property
    ''' <summary>
    ''' Deletes the row whose key matches the GFgfnummer of the given object, read late bound
    ''' because the parameter is Object. Only the GFALL row is removed here; GFALL_MG links are left
    ''' as they are.
    ''' </summary>
    Public Function Delete_GFALL(ByVal mGFALL As Object) As Boolean
        On Error GoTo ErrorInsert

        Dim strSQL As String
        Dim cmdGFALL As OleDb.OleDbCommand

        strSQL = "DELETE FROM GFALL WHERE GFgfnummer = " & mGFALL.GFgfnummer

        cmdGFALL = New OleDb.OleDbCommand(strSQL, syKonstanten.gCnn)

        ' OleCommand returns False on its own failure, and that result is passed on; runtime
        ' errors land in ErrorInsert below instead.
        If (syFunktionen.OleCommand(cmdGFALL, "GFALL") = False) Then
            Return False
        End If

        Return True

ErrorInsert:

        ' Errors are shown to the user and reported as False instead of raised to the caller.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_GFALL")
        Return False

    End Function
    ''' <summary>
    ''' Writes every column of the given object back to its row, after making sure no newer change
    ''' has been stored since the caller read it. Returns False when the stamp check fails, the
    ''' command fails or any runtime error occurs.
    ''' </summary>
    Public Function Update_GFALL(ByVal mGFALL As GFALL) As Boolean

        Dim cmdGFALL As OleDb.OleDbCommand

        Dim strSQL As String

        Dim beGFALL As New GFALL

        On Error GoTo ErrorInsert

        '----------- Alt lesen
        beGFALL = beGFALL.Read_GFALL(mGFALL.GFgfnummer)
        ' Compares the change stamp of the stored row with the one the object carries. If the key
        ' has no row, Read_GFALL returned Nothing, the access raises an error and the method ends
        ' in ErrorInsert with False.
        If CheckAEDA(beGFALL.mGFaeda, mGFALL.GFaeda) = False Then
            Return False
        End If

        ' Under VB string rules Nothing compares like "", so an unset GFloek also becomes " ".
        If mGFALL.GFloek <> "*" Then
            mGFALL.GFloek = " "
        End If

        ' Changes the caller's object in place, so the caller sees the quote substitutions after
        ' this call too.
        Replace_Az(mGFALL)

        ' Numbers and dates are spliced in between gAZ; each "?" is an OleDb positional
        ' placeholder. OleDb ignores the parameter names, so the AddWithValue calls below must
        ' follow the "?" order exactly: 18 placeholders, 18 parameters. GFaeda gets Now() and
        ' GFaeuser gets gWinUser instead of the object's values, and GFdocs is not in the list.
        strSQL = "UPDATE GFALL set GFgfnummer = " & gAZ & CStr(mGFALL.GFgfnummer) & gAZ & ", " & _
        "GFgfvorlagenr = " & gAZ & CStr(mGFALL.GFgfvorlagenr) & gAZ & ", " & _
        "GFkvertragsnr = " & gAZ & CStr(mGFALL.GFkvertragsnr) & gAZ & ", " & _
        "GFwvertragsnr = " & gAZ & CStr(mGFALL.GFwvertragsnr) & gAZ & ", " & _
        "GFmvertragsnr = " & gAZ & CStr(mGFALL.GFmvertragsnr) & gAZ & ", " & _
        "GFerposnr = " & gAZ & CStr(mGFALL.GFerposnr) & gAZ & ", " & _
        "GFeinheitennr = ?, " & _
        "GFbezeichnung = ?, " & _
        "GFbemerkung = ?, " & _
        "GFdatum = " & gAZ & CStr(mGFALL.GFdatum) & gAZ & ", " & _
        "GFwvdatum = " & gAZ & CStr(mGFALL.GFwvdatum) & gAZ & ", " & _
        "GFsortierung = ?, " & _
        "GFprojektnr = " & gAZ & CStr(mGFALL.GFprojektnr) & gAZ & ", " & _
        "GFkategorie = ?, " & _
        "GFstatus = ?, " & _
        "GFmangelId = " & gAZ & mGFALL.GFmangelId & gAZ & ", " & _
        "GFfiletype = ?, " & _
        "GFbenutzerFuer= ?, " & _
        "GFlink = ?, " & _
        "GFvertraulich = ?, " & _
        "GFvbez = ?, " & _
        "GFklasse = ?, " & _
        "GFAart = ?, " & _
        "GFAvorlage = ?, " & _
        "GFAstoreid = " & gAZ & mGFALL.GFAstoreid & gAZ & ", " & _
        "GFApgm = ?, " & _
        "GFAjournal = " & mGFALL.GFAjournal & ", " & _
        "GFloek = ?, " & _
        "GFaeda = " & gAZ & Now() & gAZ & ", " & _
        "GFaeuser = ?, " & _
        "GFerda = " & gAZ & mGFALL.GFerda & gAZ & ", " & _
        "GFeruser = ? " & _
        " WHERE GFgfnummer = " & CStr(mGFALL.GFgfnummer)

        cmdGFALL = New OleDb.OleDbCommand(strSQL, syKonstanten.gCnn)
        ' If(x, "") turns a Nothing string into "", so no parameter is sent as Nothing.
        cmdGFALL.Parameters.AddWithValue("@GFeinheitennr", If(mGFALL.GFeinheitennr, ""))
        cmdGFALL.Parameters.AddWithValue("@GFbezeichnung", If(mGFALL.GFbezeichnung, ""))
        cmdGFALL.Parameters.AddWithValue("@GFbemerkung", If(mGFALL.GFbemerkung, ""))
        cmdGFALL.Parameters.AddWithValue("@GFsortierung", If(mGFALL.GFsortierung, ""))
        cmdGFALL.Parameters.AddWithValue("@GFkategorie", If(mGFALL.GFkategorie, ""))
        cmdGFALL.Parameters.AddWithValue("@GFstatus", If(mGFALL.GFstatus, ""))
        cmdGFALL.Parameters.AddWithValue("@GFfiletype", If(mGFALL.GFfiletype, ""))
        cmdGFALL.Parameters.AddWithValue("@GFbenutzerFuer", If(mGFALL.GFbenutzerFuer, ""))
        cmdGFALL.Parameters.AddWithValue("@GFlink", If(mGFALL.GFlink, ""))
        cmdGFALL.Parameters.AddWithValue("@GFvertraulich", If(mGFALL.GFvertraulich, ""))
        cmdGFALL.Parameters.AddWithValue("@GFvbez", If(mGFALL.GFvbez, ""))
        cmdGFALL.Parameters.AddWithValue("@GFklasse", If(mGFALL.GFklasse, ""))
        cmdGFALL.Parameters.AddWithValue("@GFAart", If(mGFALL.GFAart, ""))
        cmdGFALL.Parameters.AddWithValue("@GFAvorlage", If(mGFALL.GFAvorlage, ""))
        cmdGFALL.Parameters.AddWithValue("@GFApgm", If(mGFALL.GFApgm, ""))
        cmdGFALL.Parameters.AddWithValue("@GFloek", If(mGFALL.GFloek, ""))
        ' The change user comes from gWinUser, not from the object's GFaeuser.
        cmdGFALL.Parameters.AddWithValue("@GFaeuser", If(gWinUser, ""))
        cmdGFALL.Parameters.AddWithValue("@GFeruser", If(mGFALL.GFeruser, ""))

        If (syFunktionen.OleCommand(cmdGFALL, "GFALL") = False) Then
            Return False
        End If

        'GF_MG updaten
        If beGFALL.GFmangelId <> mGFALL.GFmangelId Then
            Dim oGFMG As New CALTEZO.GFALL_MG
            oGFMG.GFMgfnummer = mGFALL.GFgfnummer
            oGFMG.GFMmangelid = mGFALL.GFmangelId
            oGFMG.Update_GFALL_MG_GF(oGFMG, beGFALL.GFmangelId)
        End If

        Return True

ErrorInsert:

        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GFALL")
        Return False


    End Function

    ''' <summary>
    ''' Writes the object as a new row, first filling quote substitutions, the comment length limit
    ''' and the creation and change stamps on the caller's object. A GFALL_MG link follows when
    ''' GFmangelId is above 0. Duplicate keys get their own message.
    ''' </summary>
    Public Function Insert_GFALL(ByVal mGFALL As GFALL) As Boolean

        Dim cmdGFALL As OleDb.OleDbCommand

        Dim strSQL As String


        On Error GoTo ErrorInsert

        If mGFALL.GFloek <> "*" Then
            mGFALL.GFloek = " "
        End If

        Replace_Az(mGFALL)

        ' Len of Nothing is 0, so an unset comment passes. Replace_Az swaps one character for one,
        ' so the limit holds after it: a 1200-character comment keeps characters 0 to 999.
        If Len(mGFALL.GFbemerkung) > 1000 Then mGFALL.GFbemerkung = mGFALL.GFbemerkung.Substring(0, 1000)

        ' An unset Date equals Nothing, #1/1/0001#. Either that or 1/1/1900 counts as no creation
        ' stamp, so the row gets the current time and the Windows user.
        If mGFALL.GFerda = Nothing Or mGFALL.GFerda = #1/1/1900# Then
            mGFALL.GFerda = Now()
            mGFALL.GFeruser = gWinUser

        End If

        ' Runs after the creation stamp is filled, so a new object with neither date set gets
        ' identical GFerda and GFaeda values and gWinUser as both users.
        If mGFALL.GFaeda = Nothing Or mGFALL.GFaeda = #1/1/1900# Then
            mGFALL.GFaeda = mGFALL.GFerda
            mGFALL.GFaeuser = mGFALL.GFeruser
        End If

        ' Column list and VALUES must stay aligned. The 18 "?" positions (the strings, GFloek and
        ' both user names) are matched in order by the AddWithValue calls below, and every other
        ' value is spliced into the text.
        strSQL = "INSERT INTO GFALL (GFgfnummer, GFgfvorlagenr, GFkvertragsnr, GFmvertragsnr, GFwvertragsnr, GFerposnr, GFeinheitennr," & _
        " GFbezeichnung, GFbemerkung, GFdatum, GFwvdatum, GFsortierung, GFprojektnr, GFkategorie, GFstatus, GFmangelId," & _
        " GFfiletype, GFbenutzerFuer, GFlink, GFvertraulich, GFvbez, GFklasse, GFAart, GFAvorlage, GFAstoreid, GFApgm, GFAjournal, GFloek, GFaeda, GFaeuser, GFerda, GFeruser) VALUES (" & _
        gAZ & CStr(mGFALL.GFgfnummer) & gAZ & ", " & gAZ & CStr(mGFALL.GFgfvorlagenr) & gAZ & ", " & gAZ & _
        CStr(mGFALL.GFkvertragsnr) & gAZ & ", " & gAZ & CStr(mGFALL.GFmvertragsnr) & gAZ & ", " & gAZ & _
        CStr(mGFALL.GFwvertragsnr) & gAZ & ", " & gAZ & _
        CStr(mGFALL.GFerposnr) & gAZ & ", ?, ?, " & _
        "?, " & gAZ & CStr(mGFALL.GFdatum) & gAZ & ", " & gAZ & CStr(mGFALL.GFwvdatum) & gAZ & ", " & _
        "?, " & gAZ & CStr(mGFALL.GFprojektnr) & gAZ & ", ?, " & _
        "?, " & gAZ & CStr(mGFALL.GFmangelId) & gAZ & ", " & _
        "?, ?, ?, " & _
        "?, ?, ?, " & _
        "?, ?, " & gAZ & mGFALL.GFAstoreid & gAZ & ", " & _
        "?, " & mGFALL.GFAjournal & ", ?, " & gAZ & mGFALL.GFaeda & gAZ & ", " & _
        "?, " & gAZ & mGFALL.GFerda & gAZ & ", ?)"

        cmdGFALL = New OleDb.OleDbCommand(strSQL, syKonstanten.gCnn)
        cmdGFALL.Parameters.AddWithValue("@GFeinheitennr", If(mGFALL.GFeinheitennr, ""))
        cmdGFALL.Parameters.AddWithValue("@GFbezeichnung", If(mGFALL.GFbezeichnung, ""))
        cmdGFALL.Parameters.AddWithValue("@GFbemerkung", If(mGFALL.GFbemerkung, ""))
        cmdGFALL.Parameters.AddWithValue("@GFsortierung", If(mGFALL.GFsortierung, ""))
        cmdGFALL.Parameters.AddWithValue("@GFkategorie", If(mGFALL.GFkategorie, ""))
        cmdGFALL.Parameters.AddWithValue("@GFstatus", If(mGFALL.GFstatus, ""))
        cmdGFALL.Parameters.AddWithValue("@GFfiletype", If(mGFALL.GFfiletype, ""))
        cmdGFALL.Parameters.AddWithValue("@GFbenutzerFuer", If(mGFALL.GFbenutzerFuer, ""))
        cmdGFALL.Parameters.AddWithValue("@GFlink", If(mGFALL.GFlink, ""))
        cmdGFALL.Parameters.AddWithValue("@GFvertraulich", If(mGFALL.GFvertraulich, ""))
        cmdGFALL.Parameters.AddWithValue("@GFvbez", If(mGFALL.GFvbez, ""))
        cmdGFALL.Parameters.AddWithValue("@GFklasse", If(mGFALL.GFklasse, ""))
        cmdGFALL.Parameters.AddWithValue("@GFAart", If(mGFALL.GFAart, ""))
        cmdGFALL.Parameters.AddWithValue("@GFAvorlage", If(mGFALL.GFAvorlage, ""))
        cmdGFALL.Parameters.AddWithValue("@GFApgm", If(mGFALL.GFApgm, ""))
        cmdGFALL.Parameters.AddWithValue("@GFloek", If(mGFALL.GFloek, ""))
        ' Unlike Update_GFALL, the insert takes the change user from the object, which the stamp
        ' logic above may have set from GFeruser.
        cmdGFALL.Parameters.AddWithValue("@GFaeuser", If(mGFALL.GFaeuser, ""))
        cmdGFALL.Parameters.AddWithValue("@GFeruser", If(mGFALL.GFeruser, ""))

        If (syFunktionen.OleCommand(cmdGFALL, "GFALL") = False) Then
            Return False
        End If

        ' A GFmangelId of 0 or below means no link, so no GFALL_MG row is written.
        If mGFALL.GFmangelId > 0 Then
            Dim oGFMG As New GFALL_MG
            oGFMG.GFMgfnummer = mGFALL.GFgfnummer
            oGFMG.GFMmangelid = mGFALL.GFmangelId
            oGFMG.Insert_GFALL_MG(oGFMG)
        End If
        Return True

ErrorInsert:

        ' DupKeyError judges the error text; a matching error gets the short duplicate-key message
        ' instead of the raw error number and text.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert GFALL")
            Return False
        End If

        MsgBox("Fehler: " & _
                     Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert GFALL")
        Return False

    End Function
    ''' <summary>
    ''' Rewrites only GFbenutzerFuer of the row with the object's key. There is no CheckAEDA test
    ''' and no change stamp, so GFaeda and GFaeuser keep their stored values.
    ''' </summary>
    Public Function Update_GFALL_BenutzerFuer(ByVal mGFALL As GFALL) As Boolean

        Dim cmdGFALL As OleDb.OleDbCommand

        Dim strSQL As String

        Dim beGFALL As New GFALL

        On Error GoTo ErrorInsert

        ' The value goes in as the single positional parameter; the key is spliced into the text.
        strSQL = "UPDATE GFALL set GFbenutzerFuer= ?  WHERE GFgfnummer = " & CStr(mGFALL.GFgfnummer)

        cmdGFALL = New OleDb.OleDbCommand(strSQL, syKonstanten.gCnn)
        cmdGFALL.Parameters.AddWithValue("@GFbenutzerFuer", If(mGFALL.GFbenutzerFuer, ""))

        If (syFunktionen.OleCommand(cmdGFALL, "GFALL") = False) Then
            Return False
        End If

        Return True

ErrorInsert:

        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GFALL_BenutzerFuer")
        Return False

    End Function
    ''' <summary>
    ''' Rewrites only GFprojektnr, spliced between gAZ, for the object's key. Like the other
    ''' single-column updates it skips the stamp check and leaves GFaeda and GFaeuser unchanged.
    ''' </summary>
    Public Function Update_GFALL_GFprojektnr(ByVal mGFALL As GFALL) As Boolean

        Dim cmdGFALL As OleDb.OleDbCommand

        Dim strSQL As String


        Dim beGFALL As New GFALL

        On Error GoTo ErrorInsert

        strSQL = "UPDATE GFALL set GFprojektnr = " & gAZ & CStr(mGFALL.GFprojektnr) & gAZ & "  WHERE GFgfnummer = " & CStr(mGFALL.GFgfnummer)

        cmdGFALL = New OleDb.OleDbCommand(strSQL, syKonstanten.gCnn)

        If (syFunktionen.OleCommand(cmdGFALL, "GFALL") = False) Then
            Return False
        End If

        Return True

ErrorInsert:

        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GFALL_projektnr")
        Return False

    End Function


    ''' <summary>
    ''' Rewrites only GFfiletype, passed as a parameter with Nothing sent as "", for the object's
    ''' key. The stamp check and the change stamps are skipped.
    ''' </summary>
    Public Function Update_GFALL_GFfiletype(ByVal mGFALL As GFALL) As Boolean

        Dim cmdGFALL As OleDb.OleDbCommand

        Dim strSQL As String


        Dim beGFALL As New GFALL

        On Error GoTo ErrorInsert

        strSQL = "UPDATE GFALL set GFfiletype = ?  WHERE GFgfnummer = " & CStr(mGFALL.GFgfnummer)

        cmdGFALL = New OleDb.OleDbCommand(strSQL, syKonstanten.gCnn)
        cmdGFALL.Parameters.AddWithValue("@GFfiletype", If(mGFALL.GFfiletype, ""))

        If (syFunktionen.OleCommand(cmdGFALL, "GFALL") = False) Then
            Return False
        End If

        Return True

ErrorInsert:

        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GFALL_filetype")
        Return False

    End Function


    ''' <summary>
    ''' Rewrites only GFAstoreid, spliced between gAZ, for the object's key. The stamp check and the
    ''' change stamps are skipped.
    ''' </summary>
    Public Function Update_GFALL_GFAstoreid(ByVal mGFALL As GFALL) As Boolean

        Dim cmdGFALL As OleDb.OleDbCommand

        Dim strSQL As String


        Dim beGFALL As New GFALL

        On Error GoTo ErrorInsert

        strSQL = "UPDATE GFALL set GFAstoreid = " & gAZ & CStr(mGFALL.GFAstoreid) & gAZ & "  WHERE GFgfnummer = " & CStr(mGFALL.GFgfnummer)

        cmdGFALL = New OleDb.OleDbCommand(strSQL, syKonstanten.gCnn)

        If (syFunktionen.OleCommand(cmdGFALL, "GFALL") = False) Then
            Return False
        End If

        Return True

ErrorInsert:

        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GFALL_GFAstoreid")
        Return False

    End Function

    ''' <summary>
    ''' Shared: adjusts the stored document counter by nDocs, where a positive value adds and a
    ''' negative value subtracts, and the result is floored at 0. It has no On Error handler, so a
    ''' failing reader raises to the caller; only OleCommand's False becomes a False result.
    ''' </summary>
    Public Shared Function Update_GFALL_Docs(ByVal nGFgfnummer As Long, ByVal nDocs As Long) As Boolean

        Dim deGFALL As New GFALL

        Dim strSQL As String

        'lesen
        Dim cmdGFALL As OleDb.OleDbCommand
        Dim rdrGFALL As OleDb.OleDbDataReader

        strSQL = "SELECT GFdocs FROM GFALL WHERE GFgfnummer = " & nGFgfnummer

        cmdGFALL = New OleDb.OleDbCommand(strSQL, syKonstanten.gCnn)

        rdrGFALL = cmdGFALL.ExecuteReader()

        ' HasRows reports whether the query found anything; when the key has no row, GFdocs stays
        ' 0 and the UPDATE below matches nothing.
        rdrGFALL.Read()

        If rdrGFALL.HasRows Then
            deGFALL.GFdocs = syFunktionen.CheckDBNull(rdrGFALL("GFdocs"), enumObjectType.GFLongType)
        End If

        rdrGFALL.Close()

        'addieren oder subtrahieren
        deGFALL.GFdocs = deGFALL.GFdocs + nDocs
        ' Clamp example: a stored 2 with nDocs = -3 gives -1, which is written as 0. A stored 2
        ' with nDocs = 3 gives 5.
        If deGFALL.GFdocs < 0 Then deGFALL.GFdocs = 0
        strSQL = "UPDATE GFALL set GFdocs = " & gAZ & CStr(deGFALL.GFdocs) & gAZ & " WHERE GFgfnummer = " & CStr(nGFgfnummer)
        cmdGFALL = New OleDb.OleDbCommand(strSQL, syKonstanten.gCnn)
        If syFunktionen.OleCommand(cmdGFALL, "GFALL") = False Then
            Return False
        End If

        Return True

    End Function
    ''' <summary>
    ''' Loads one row by key into a new instance, or returns Nothing when no row exists or an error
    ''' occurs. Update_GFALL relies on this to get the stored state.
    ''' </summary>
    Public Function Read_GFALL(ByVal nGFgfnummer As Long) As GFALL
        Dim deGFALL As New GFALL
        Dim strSQL As String

        On Error GoTo ErrorRead

        Dim cmdGFALL As OleDb.OleDbCommand
        Dim rdrGFALL As OleDb.OleDbDataReader

        ' LEFT JOIN keeps the row even when GFgfvorlagenr has no GFALL_VORLAGE entry;
        ' GVLbezeichnung is then DBNull and goes through CheckDBNull like the other columns.
        strSQL = "SELECT GFALL.*, GFALL_VORLAGE.GVLbezeichnung FROM GFALL LEFT JOIN GFALL_VORLAGE ON GFALL.GFgfvorlagenr = GFALL_VORLAGE.GVLgfvorlagenr WHERE GFALL.GFgfnummer = " & nGFgfnummer

        cmdGFALL = New OleDb.OleDbCommand(strSQL, syKonstanten.gCnn)

        rdrGFALL = cmdGFALL.ExecuteReader()

        ' Read moves to the first row when there is one; only that row is copied.
        rdrGFALL.Read()

        ' CheckDBNull gets a type code for each column, so DBNull values come back in a form that
        ' fits the target property.
        If rdrGFALL.HasRows Then
            deGFALL.GFgfnummer = syFunktionen.CheckDBNull(rdrGFALL("GFgfnummer"), enumObjectType.GFLongType)
            deGFALL.GFgfvorlagenr = syFunktionen.CheckDBNull(rdrGFALL("GFgfvorlagenr"), enumObjectType.GFLongType)
            deGFALL.GFkvertragsnr = syFunktionen.CheckDBNull(rdrGFALL("GFkvertragsnr"), enumObjectType.GFLongType)
            deGFALL.GFmvertragsnr = syFunktionen.CheckDBNull(rdrGFALL("GFmvertragsnr"), enumObjectType.GFLongType)
            deGFALL.GFwvertragsnr = syFunktionen.CheckDBNull(rdrGFALL("GFwvertragsnr"), enumObjectType.GFLongType)
            deGFALL.GFerposnr = syFunktionen.CheckDBNull(rdrGFALL("GFerposnr"), enumObjectType.GFLongType)
            deGFALL.GFeinheitennr = syFunktionen.CheckDBNull(rdrGFALL("GFeinheitennr"), enumObjectType.GFStrType)
            deGFALL.GFbezeichnung = syFunktionen.CheckDBNull(rdrGFALL("GFbezeichnung"), enumObjectType.GFStrType)
            deGFALL.GFbemerkung = syFunktionen.CheckDBNull(rdrGFALL("GFbemerkung"), enumObjectType.GFStrType)
            deGFALL.GFdatum = syFunktionen.CheckDBNull(rdrGFALL("GFdatum"), enumObjectType.GFDateType)
            deGFALL.GFwvdatum = syFunktionen.CheckDBNull(rdrGFALL("GFwvdatum"), enumObjectType.GFDateType)
            deGFALL.GFsortierung = syFunktionen.CheckDBNull(rdrGFALL("GFsortierung"), enumObjectType.GFStrType)
            deGFALL.GFprojektnr = syFunktionen.CheckDBNull(rdrGFALL("GFprojektnr"), enumObjectType.GFLongType)
            deGFALL.GFkategorie = syFunktionen.CheckDBNull(rdrGFALL("GFkategorie"), enumObjectType.GFStrType)
            deGFALL.GFstatus = syFunktionen.CheckDBNull(rdrGFALL("GFstatus"), enumObjectType.GFStrType)
            deGFALL.GFmangelId = syFunktionen.CheckDBNull(rdrGFALL("GFmangelId"), enumObjectType.GFLongType)
            deGFALL.GFfiletype = syFunktionen.CheckDBNull(rdrGFALL("GFfiletype"), enumObjectType.GFStrType)
            deGFALL.GFbenutzerFuer = syFunktionen.CheckDBNull(rdrGFALL("GFbenutzerFuer"), enumObjectType.GFStrType)
            deGFALL.GFlink = syFunktionen.CheckDBNull(rdrGFALL("GFlink"), enumObjectType.GFStrType)
            deGFALL.GFvertraulich = syFunktionen.CheckDBNull(rdrGFALL("GFvertraulich"), enumObjectType.GFStrType)
            deGFALL.GFvbez = syFunktionen.CheckDBNull(rdrGFALL("GFvbez"), enumObjectType.GFStrType)
            deGFALL.GFklasse = syFunktionen.CheckDBNull(rdrGFALL("GFklasse"), enumObjectType.GFStrType)
            deGFALL.GFdocs = syFunktionen.CheckDBNull(rdrGFALL("GFdocs"), enumObjectType.GFLongType)
            deGFALL.GFloek = syFunktionen.CheckDBNull(rdrGFALL("GFloek"), enumObjectType.GFStrType)
            deGFALL.GFaeda = syFunktionen.CheckDBNull(rdrGFALL("GFaeda"), enumObjectType.GFDateType)
            deGFALL.GFaeuser = syFunktionen.CheckDBNull(rdrGFALL("GFaeuser"), enumObjectType.GFStrType)
            deGFALL.GFerda = syFunktionen.CheckDBNull(rdrGFALL("GFerda"), enumObjectType.GFDateType)
            deGFALL.GFeruser = syFunktionen.CheckDBNull(rdrGFALL("GFeruser"), enumObjectType.GFStrType)
            deGFALL.GFAart = syFunktionen.CheckDBNull(rdrGFALL("GFAart"), enumObjectType.GFStrType)
            deGFALL.GFAvorlage = syFunktionen.CheckDBNull(rdrGFALL("GFAvorlage"), enumObjectType.GFStrType)
            deGFALL.GFAstoreid = syFunktionen.CheckDBNull(rdrGFALL("GFAstoreid"), enumObjectType.GFLongType)
            deGFALL.GFApgm = syFunktionen.CheckDBNull(rdrGFALL("GFApgm"), enumObjectType.GFStrType)
            ' Passes through the Integer GFAjournal property into the Boolean field.
            deGFALL.GFAjournal = syFunktionen.CheckDBNull(rdrGFALL("GFAjournal"), enumObjectType.GFBoolType)

            deGFALL._GVLbezeichnung = syFunktionen.CheckDBNull(rdrGFALL("GVLbezeichnung"), enumObjectType.GFStrType)

        Else
            ' A missing key gives Nothing with no message, unlike the error path below, which also
            ' shows a MsgBox.
            deGFALL = Nothing
        End If

        rdrGFALL.Close()

        Return deGFALL

ErrorRead:

        ' The reader may already be closed or never opened when the error occurs, so it is closed
        ' only when still open.
        If rdrGFALL IsNot Nothing AndAlso Not rdrGFALL.IsClosed Then rdrGFALL.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_GFALL")

        Return Nothing

    End Function
    ''' <summary>
    ''' Replaces each double quote with a single quote in nine of the string fields, working late
    ''' bound through Object. It changes the passed instance itself, and the same reference is
    ''' returned.
    ''' </summary>
    Private Function Replace_Az(ByVal mGFALL As Object) As GFALL
        mGFALL.GFeinheitennr = Replace(mGFALL.GFeinheitennr, Chr(34), "'")
        mGFALL.GFbezeichnung = Replace(mGFALL.GFbezeichnung, Chr(34), "'")
        mGFALL.GFbemerkung = Replace(mGFALL.GFbemerkung, Chr(34), "'")
        mGFALL.GFsortierung = Replace(mGFALL.GFsortierung, Chr(34), "'")
        mGFALL.GFkategorie = Replace(mGFALL.GFkategorie, Chr(34), "'")
        mGFALL.GFstatus = Replace(mGFALL.GFstatus, Chr(34), "'")
        mGFALL.GFfiletype = Replace(mGFALL.GFfiletype, Chr(34), "'")
        mGFALL.GFbenutzerFuer = Replace(mGFALL.GFbenutzerFuer, Chr(34), "'")
        mGFALL.GFlink = Replace(mGFALL.GFlink, Chr(34), "'")

        Return mGFALL
    End Function
    ''' <summary>
    ''' Shared: returns GFbezeichnung of the row with the given key. With no row, Exit Function
    ''' leaves the String default Nothing as the result; on an error it shows a MsgBox and returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetF_GFgfbezeichnung(ByVal nGFgfnummer As Long) As String
        On Error GoTo ErrorGet
        Dim strSQL As String
        strSQL = "Select GFbezeichnung from GFALL WHERE GFgfnummer = " & nGFgfnummer

        Dim cmdSelect As OleDb.OleDbCommand
        Dim rdrGFALL As OleDb.OleDbDataReader
        cmdSelect = New OleDb.OleDbCommand(strSQL, syKonstanten.gCnn)
        rdrGFALL = cmdSelect.ExecuteReader()
        ' The loop body returns on the first row, so at most one value is read and the reader is
        ' closed before returning.
        While rdrGFALL.Read()
            GetF_GFgfbezeichnung = rdrGFALL("GFbezeichnung")
            rdrGFALL.Close()
            Return GetF_GFgfbezeichnung
        End While
        rdrGFALL.Close()
        Exit Function
ErrorGet:
        ' The reader may already be closed by the loop body, so it is closed only when still open.
        If rdrGFALL IsNot Nothing AndAlso Not rdrGFALL.IsClosed Then rdrGFALL.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_GFbezeichnung")
        Return Nothing

    End Function
End Class
