Option Strict Off
Option Explicit On

Imports GCON.syFunktionen
Imports GCON.syKonstanten

''' <summary>
''' One row of ER_ELO, linking an archived document identified by ELOid to an invoice entry through
''' ELOwvnr and ELOposnr, together with its read, insert, update and delete methods. The
''' underscore-prefixed properties hold values from other tables and are never written by Insert or
''' Update.
''' </summary>
Public Class ER_ELO
    Private mELOid As String
    Private mELOkurzbezeichnung As String
    Private mELOdatum As Date
    Private mELOablage As Date
    Private mELObarcode As String
    Private mELOredat As Date
    Private mELOrenr As String
    Private mELOnetto As Decimal
    Private mELOwcd As String
    Private mELOfällig As Date
    Private mELOkommentar As String
    Private mELObenutzer As String
    Private mELOfirma As String
    Private mELOprojektnr As Long
    Private mELOwvnr As Long
    Private mELOposnr As Long
    Private mELOadnr As Long
    Private mELOsube As String
    Private mELOstatus As String
    Private mELObemerkungen As String
    Private mELOtest As String
    Private mELOaeda As Date
    Private mELOaeuser As String
    Private mELOerda As Date
    Private mELOeruser As String
    Private mELOappstatus As String
    Private m_ERerechnungsnr As String
    Private m_ERzahlbetrag As Decimal
    Private m_ERgeprueft As String
    Private m_ERfbuser As String
    Private m_ERfbuser2 As String
    Private m_ERfbdatum As Date
    Private m_ERfbdatum2 As Date
    Private m_PJname As String
    Private m_PJkurzzeichen As String

    Public Property ELOid As String
        Get
            Return mELOid
        End Get
        Set(value As String)
            mELOid = value
        End Set
    End Property
    Public Property ELOkurzbezeichnung As String
        Get
            Return mELOkurzbezeichnung
        End Get
        Set(value As String)
            mELOkurzbezeichnung = value
        End Set
    End Property
    Public Property ELOdatum As Date
        Get
            Return mELOdatum
        End Get
        Set(value As Date)
            mELOdatum = value
        End Set
    End Property
    Public Property ELOablage As Date
        Get
            Return mELOablage
        End Get
        Set(value As Date)
            mELOablage = value
        End Set
    End Property
    Public Property ELObarcode As String
        Get
            Return mELObarcode
        End Get
        Set(value As String)
            mELObarcode = value
        End Set
    End Property
    Public Property ELOredat As Date
        Get
            Return mELOredat
        End Get
        Set(value As Date)
            mELOredat = value
        End Set
    End Property
    Public Property ELOrenr As String
        Get
            Return mELOrenr
        End Get
        Set(value As String)
            mELOrenr = value
        End Set
    End Property
    Public Property ELOnetto As Decimal
        Get
            Return mELOnetto
        End Get
        Set(value As Decimal)
            mELOnetto = value
        End Set
    End Property
    Public Property ELOwcd As String
        Get
            Return mELOwcd
        End Get
        Set(value As String)
            mELOwcd = value
        End Set
    End Property
    Public Property ELOfällig As Date
        Get
            Return mELOfällig
        End Get
        Set(value As Date)
            mELOfällig = value
        End Set
    End Property
    Public Property ELOkommentar As String
        Get
            Return mELOkommentar
        End Get
        Set(value As String)
            mELOkommentar = value
        End Set
    End Property
    Public Property ELObenutzer As String
        Get
            Return mELObenutzer
        End Get
        Set(value As String)
            mELObenutzer = value
        End Set
    End Property
    Public Property ELOfirma As String
        Get
            Return mELOfirma
        End Get
        Set(value As String)
            mELOfirma = value
        End Set
    End Property
    Public Property ELOprojektnr As Long
        Get
            Return mELOprojektnr
        End Get
        Set(value As Long)
            mELOprojektnr = value
        End Set
    End Property
    Public Property ELOwvnr As Long
        Get
            Return mELOwvnr
        End Get
        Set(value As Long)
            mELOwvnr = value
        End Set
    End Property
    Public Property ELOposnr As Long
        Get
            Return mELOposnr
        End Get
        Set(value As Long)
            mELOposnr = value
        End Set
    End Property
    Public Property ELOadnr As Long
        Get
            Return mELOadnr
        End Get
        Set(value As Long)
            mELOadnr = value
        End Set
    End Property
    Public Property ELOsube As String
        Get
            Return mELOsube
        End Get
        Set(value As String)
            mELOsube = value
        End Set
    End Property
    Public Property ELOstatus As String
        Get
            Return mELOstatus
        End Get
        Set(value As String)
            mELOstatus = value
        End Set
    End Property
    Public Property ELObemerkungen As String
        Get
            Return mELObemerkungen
        End Get
        Set(value As String)
            mELObemerkungen = value
        End Set
    End Property
    Public Property ELOtest As String
        Get
            Return mELOtest
        End Get
        Set(value As String)
            mELOtest = value
        End Set
    End Property
    Public Property ELOaeda As Date
        Get
            Return mELOaeda
        End Get
        Set(value As Date)
            mELOaeda = value
        End Set
    End Property
    Public Property ELOaeuser As String
        Get
            Return mELOaeuser
        End Get
        Set(value As String)
            mELOaeuser = value
        End Set
    End Property
    Public Property ELOerda As Date
        Get
            Return mELOerda
        End Get
        Set(value As Date)
            mELOerda = value
        End Set
    End Property
    Public Property ELOeruser As String
        Get
            Return mELOeruser
        End Get
        Set(value As String)
            mELOeruser = value
        End Set
    End Property
    Public Property ELOappstatus As String
        Get
            Return mELOappstatus
        End Get
        Set(value As String)
            mELOappstatus = value
        End Set
    End Property

    ''' <summary>
    ''' Numeric fields start at 0 and the listed text fields at an empty string. A fresh record
    ''' therefore has ELOwvnr = ELOposnr = 0, which the update treats as not linked to an invoice
    ''' entry. Dates and the remaining strings keep their type defaults, Date.MinValue and Nothing.
    ''' </summary>
    Public Sub New()
        ELOadnr = 0
        ELOnetto = 0
        ELOwvnr = 0
        ELOposnr = 0
        ELOprojektnr = 0
        ELOsube = ""
        ELOkommentar = ""
        ELObemerkungen = ""
        ELOkurzbezeichnung = ""
        ELOappstatus = ""
    End Sub

    ''' <summary>
    ''' Filled only by Read_ER_ELO from the ER join and never saved.
    ''' </summary>
    Public Property _ERerechnungsnr As String
        Get
            Return m_ERerechnungsnr
        End Get
        Set(value As String)
            m_ERerechnungsnr = value
        End Set
    End Property
    Public Property _ERzahlbetrag As Decimal
        Get
            Return m_ERzahlbetrag
        End Get
        Set(value As Decimal)
            m_ERzahlbetrag = value
        End Set
    End Property
    ''' <summary>
    ''' None of the methods in this class sets or saves _ERgeprueft, _ERfbuser, _ERfbuser2,
    ''' _ERfbdatum or _ERfbdatum2.
    ''' </summary>
    Public Property _ERgeprueft As String
        Get
            Return m_ERgeprueft
        End Get
        Set(value As String)
            m_ERgeprueft = value
        End Set
    End Property
    Public Property _ERfbuser As String
        Get
            Return m_ERfbuser
        End Get
        Set(value As String)
            m_ERfbuser = value
        End Set
    End Property
    Public Property _ERfbuser2 As String
        Get
            Return m_ERfbuser2
        End Get
        Set(value As String)
            m_ERfbuser2 = value
        End Set
    End Property
    Public Property _ERfbdatum As Date
        Get
            Return m_ERfbdatum
        End Get
        Set(value As Date)
            m_ERfbdatum = value
        End Set
    End Property
    Public Property _ERfbdatum2 As Date
        Get
            Return m_ERfbdatum2
        End Get
        Set(value As Date)
            m_ERfbdatum2 = value
        End Set
    End Property
    ''' <summary>
    ''' _PJname and _PJkurzzeichen are likewise not set or saved by any method in this class.
    ''' </summary>
    Public Property _PJname As String
        Get
            Return m_PJname
        End Get
        Set(value As String)
            m_PJname = value
        End Set
    End Property
    Public Property _PJkurzzeichen As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(value As String)
            m_PJkurzzeichen = value
        End Set
    End Property


    ''' <summary>
    ''' Deletes the record with the given ELOid. Returns False when OleCommand fails, or after a
    ''' message box on a runtime error; otherwise returns True.
    ''' </summary>
    Public Function Delete_ER_ELO(ByVal mER_ELO As ER_ELO) As Boolean
        Dim Update As OleDb.OleDbCommand
        Dim sql As String

        'UPGRADE_WARNING: Bei Aktion 1055 In „On Error GoTo“ wird eine Zeilennummer oder ein Bezeichner vorausgesetzt. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        On Error GoTo L0

        sql = "DELETE FROM ER_ELO WHERE ELOid = ?"
        ' The command runs on the shared connection gCnn; this class never opens or closes it.
        Update = New OleDb.OleDbCommand(sql, gCnn)
        ' A Nothing id is bound as an empty string, so the placeholder always receives a value.
        Update.Parameters.AddWithValue("@ELOid", If(mER_ELO.ELOid, ""))

        ' A False result from OleCommand is passed on without a message box here.
        If Not OleCommand(Update, "ER_ELO") Then Return False

        Return True
L0:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Delete_ER_ELO")
        Return False
    End Function

    ''' <summary>
    ''' Writes the record matching ELOid after normalising quotes and the status. Returns False when
    ''' OleCommand fails, or after a message box on a runtime error.
    ''' </summary>
    Public Function Update_ER_ELO(ByVal mER_ELO As ER_ELO) As Boolean

        Dim Update As OleDb.OleDbCommand
        Dim sql As String

        Dim buER_ELO As ER_ELO = New ER_ELO

        'UPGRADE_WARNING: Bei Aktion 1055 In „On Error GoTo“ wird eine Zeilennummer oder ein Bezeichner vorausgesetzt. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        On Error GoTo L0
        ' Replace_Az changes the caller's object in place and its return value is ignored. After a
        ' save, the passed object holds the replaced text.
        Replace_Az(mER_ELO)
        ' A record linked to no invoice entry (ELOwvnr and ELOposnr both 0) does not keep status
        ' "1"; it is reset to "0" on the caller's object before saving. A status of Nothing
        ' compares unequal to "1" and is left alone.
        If mER_ELO.ELOwvnr = 0 And mER_ELO.ELOposnr = 0 And mER_ELO.ELOstatus = "1" Then mER_ELO.ELOstatus = "0"
        ' ELOid appears in both SET and WHERE and is bound to the same value both times, so this
        ' method cannot change a record's key; it rewrites the key with itself. ELOkurzbezeichnung
        ' is in the SET list and is written from the object.
        sql = "UPDATE ER_ELO set " &
            "ELOid = ?, ELOkurzbezeichnung = ?, ELOdatum = ?, ELOablage = ?, ELObarcode = ?, " &
            "ELOredat = ?, ELOrenr = ?, ELOnetto = ?, ELOwcd = ?, ELOfällig = ?, " &
            "ELOkommentar = ?, ELObenutzer = ?, ELOfirma = ?, ELOprojektnr = ?, " &
            "ELOadnr = ?, ELOsube = ?, ELOwvnr = ?, ELOposnr = ?, ELOstatus = ?, " &
            "ELOappstatus = ?, ELObemerkungen = ?, ELOtest = ?, ELOaeda = ?, " &
            "ELOaeuser = ?, ELOerda = ?, ELOeruser = ? " &
            " WHERE ELOid = ?"

        Update = New OleDb.OleDbCommand(sql, gCnn)
        ' OleDb binds the "?" placeholders by position, not by name, so the order of these
        ' AddWithValue calls must match the SET list followed by the WHERE value. The "@" names
        ' are only labels. Adding or moving a column means moving its parameter to the same
        ' position.
        Update.Parameters.AddWithValue("@ELOid", If(mER_ELO.ELOid, ""))
        Update.Parameters.AddWithValue("@ELOkurzbezeichnung", If(mER_ELO.ELOkurzbezeichnung, ""))
        ' Date properties have no null state; an unset one holds Date.MinValue and is sent as
        ' that.
        Update.Parameters.AddWithValue("@ELOdatum", mER_ELO.ELOdatum)
        Update.Parameters.AddWithValue("@ELOablage", mER_ELO.ELOablage)
        ' Nothing strings are sent as empty strings, so every placeholder is bound to a value.
        ' Insert and Update follow the same pattern for all text columns.
        Update.Parameters.AddWithValue("@ELObarcode", If(mER_ELO.ELObarcode, ""))
        Update.Parameters.AddWithValue("@ELOredat", mER_ELO.ELOredat)
        Update.Parameters.AddWithValue("@ELOrenr", If(mER_ELO.ELOrenr, ""))
        Update.Parameters.AddWithValue("@ELOnetto", StrFld(mER_ELO.ELOnetto))
        Update.Parameters.AddWithValue("@ELOwcd", If(mER_ELO.ELOwcd, ""))
        Update.Parameters.AddWithValue("@ELOfällig", mER_ELO.ELOfällig)
        Update.Parameters.AddWithValue("@ELOkommentar", If(mER_ELO.ELOkommentar, ""))
        Update.Parameters.AddWithValue("@ELObenutzer", If(mER_ELO.ELObenutzer, ""))
        Update.Parameters.AddWithValue("@ELOfirma", If(mER_ELO.ELOfirma, ""))
        Update.Parameters.AddWithValue("@ELOprojektnr", mER_ELO.ELOprojektnr)
        Update.Parameters.AddWithValue("@ELOadnr", mER_ELO.ELOadnr)
        Update.Parameters.AddWithValue("@ELOsube", If(mER_ELO.ELOsube, ""))
        Update.Parameters.AddWithValue("@ELOwvnr", mER_ELO.ELOwvnr)
        Update.Parameters.AddWithValue("@ELOposnr", mER_ELO.ELOposnr)
        Update.Parameters.AddWithValue("@ELOstatus", If(mER_ELO.ELOstatus, ""))
        Update.Parameters.AddWithValue("@ELOappstatus", If(mER_ELO.ELOappstatus, ""))
        Update.Parameters.AddWithValue("@ELObemerkungen", If(mER_ELO.ELObemerkungen, ""))
        Update.Parameters.AddWithValue("@ELOtest", If(mER_ELO.ELOtest, ""))
        ' The change stamp is always replaced with the current time and gWinUser, whatever the
        ' object holds.
        Update.Parameters.AddWithValue("@ELOaeda", Now)
        Update.Parameters.AddWithValue("@ELOaeuser", gWinUser)
        ' The creation stamp is written back from the object. It survives only if the object
        ' carries the values read from the database; an unread, freshly constructed ER_ELO would
        ' send Date.MinValue and an empty user.
        Update.Parameters.AddWithValue("@ELOerda", mER_ELO.ELOerda)
        Update.Parameters.AddWithValue("@ELOeruser", If(mER_ELO.ELOeruser, ""))
        Update.Parameters.AddWithValue("@ELOidWhere", If(mER_ELO.ELOid, ""))

        If Not OleCommand(Update, "ER_ELO") Then Return False

        Return True
L0:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update ER_ELO")
        Return False
    End Function
    ''' <summary>
    ''' Creates a new record from the object. Returns False when OleCommand fails, or after a
    ''' message box on a runtime error.
    ''' </summary>
    Public Function Insert_ER_ELO(ByVal mER_ELO As ER_ELO) As Boolean
        Dim Insert As OleDb.OleDbCommand
        Dim sql As String

        'UPGRADE_WARNING: Bei Aktion 1055 In „On Error GoTo“ wird eine Zeilennummer oder ein Bezeichner vorausgesetzt. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        On Error GoTo L0
        ' As in the update, the caller's object is modified in place before its values are bound.
        Replace_Az(mER_ELO)
        sql = "INSERT INTO ER_ELO " &
            "(ELOid, ELOkurzbezeichnung, ELOdatum, ELOablage, ELObarcode, " &
            "ELOredat, ELOrenr, ELOnetto, ELOwcd, ELOfällig, " &
            "ELOkommentar, ELObenutzer, ELOfirma, ELOprojektnr, ELOadnr, " &
            "ELOsube, ELOwvnr, ELOposnr, ELObemerkungen, " &
            "ELOstatus, ELOappstatus, ELOtest, ELOaeda, " &
            "ELOaeuser, ELOerda, ELOeruser) VALUES (" &
            "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
            "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        Insert = New OleDb.OleDbCommand(sql, gCnn)
        ' The same positional rule applies here. The 26 parameters must follow the 26 columns of
        ' the column list exactly, including ELObemerkungen coming before ELOstatus in this
        ' statement.
        Insert.Parameters.AddWithValue("@ELOid", If(mER_ELO.ELOid, ""))
        Insert.Parameters.AddWithValue("@ELOkurzbezeichnung", If(mER_ELO.ELOkurzbezeichnung, ""))
        Insert.Parameters.AddWithValue("@ELOdatum", mER_ELO.ELOdatum)
        Insert.Parameters.AddWithValue("@ELOablage", mER_ELO.ELOablage)
        Insert.Parameters.AddWithValue("@ELObarcode", If(mER_ELO.ELObarcode, ""))
        Insert.Parameters.AddWithValue("@ELOredat", mER_ELO.ELOredat)
        Insert.Parameters.AddWithValue("@ELOrenr", If(mER_ELO.ELOrenr, ""))
        Insert.Parameters.AddWithValue("@ELOnetto", StrFld(mER_ELO.ELOnetto))
        Insert.Parameters.AddWithValue("@ELOwcd", If(mER_ELO.ELOwcd, ""))
        Insert.Parameters.AddWithValue("@ELOfällig", mER_ELO.ELOfällig)
        Insert.Parameters.AddWithValue("@ELOkommentar", If(mER_ELO.ELOkommentar, ""))
        Insert.Parameters.AddWithValue("@ELObenutzer", If(mER_ELO.ELObenutzer, ""))
        Insert.Parameters.AddWithValue("@ELOfirma", If(mER_ELO.ELOfirma, ""))
        Insert.Parameters.AddWithValue("@ELOprojektnr", mER_ELO.ELOprojektnr)
        Insert.Parameters.AddWithValue("@ELOadnr", mER_ELO.ELOadnr)
        Insert.Parameters.AddWithValue("@ELOsube", If(mER_ELO.ELOsube, ""))
        Insert.Parameters.AddWithValue("@ELOwvnr", mER_ELO.ELOwvnr)
        Insert.Parameters.AddWithValue("@ELOposnr", mER_ELO.ELOposnr)
        Insert.Parameters.AddWithValue("@ELObemerkungen", If(mER_ELO.ELObemerkungen, ""))
        Insert.Parameters.AddWithValue("@ELOstatus", If(mER_ELO.ELOstatus, ""))
        Insert.Parameters.AddWithValue("@ELOappstatus", If(mER_ELO.ELOappstatus, ""))
        Insert.Parameters.AddWithValue("@ELOtest", If(mER_ELO.ELOtest, ""))
        ' On insert both stamps are set to now and gWinUser, and any stamps on the object are
        ' ignored. The two Now calls are separate, so the change and creation times can differ
        ' slightly.
        Insert.Parameters.AddWithValue("@ELOaeda", Now)
        Insert.Parameters.AddWithValue("@ELOaeuser", gWinUser)
        Insert.Parameters.AddWithValue("@ELOerda", Now)
        Insert.Parameters.AddWithValue("@ELOeruser", gWinUser)

        If Not OleCommand(Insert, "ER_ELO") Then Return False

        Return True
L0:
        ' A fixed duplicate-key message is shown when DupKeyError accepts Err.Description. Any
        ' other error is shown with its number and description.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, "Fehler in Insert ER_ELO")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, vbCritical, "Fehler in Insert ER_ELO")
        End If
        Return False
    End Function
    ''' <summary>
    ''' Loads one record by ELOid together with the invoice number and payment amount of the linked
    ''' ER entry. Returns Nothing when the id is not found or an error occurs.
    ''' </summary>
    Public Function Read_ER_ELO(nELOid As String) As ER_ELO

        Dim SelECMD As OleDb.OleDbCommand
        Dim SelECMDRead As OleDb.OleDbDataReader
        Dim sql As String

        Dim mER_ELO As ER_ELO = New ER_ELO
        'UPGRADE_WARNING: Bei Aktion 1055 In „On Error GoTo“ wird eine Zeilennummer oder ein Bezeichner vorausgesetzt. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        On Error GoTo L0
        ' The LEFT JOIN keeps the ER_ELO row even when no ER row has the same ELOwvnr/ELOposnr
        ' pair. ERerechnungsnr and ERzahlbetrag then come back as DBNull and go through
        ' CheckDBNull below. Only ELOid selects the row.
        sql = "SELECT ER_ELO.*, ER.ERerechnungsnr, ER.ERzahlbetrag FROM ER_ELO LEFT JOIN ER on ER_ELO.ELOwvnr = ER.ERwvnr and ER_ELO.ELOposnr = ER.ERposnr WHERE ELOid = ?"
        SelECMD = New OleDb.OleDbCommand(sql, gCnn)
        SelECMD.Parameters.AddWithValue("@ELOid", If(nELOid, ""))
        'UPGRADE_WARNING: Objekt SelECMDRead kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
        SelECMDRead = SelECMD.ExecuteReader()
        ' Only the first row is read. If more than one ER row matches the pair, the join yields
        ' several rows and the rest are ignored.
        SelECMDRead.Read()

        ' HasRows tells whether the result had any row at all. When it had none, the method
        ' returns Nothing.
        If SelECMDRead.HasRows Then
            'UPGRADE_WARNING: Objekt SelECMDRead() kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            'UPGRADE_WARNING: Objekt mER_ELO.ELOid kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOid = SelECMDRead("ELOid")
            'UPGRADE_WARNING: Objekt mER_ELO.ELOkurzbezeichnung kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOkurzbezeichnung = CheckDBNull(SelECMDRead("ELOkurzbezeichnung"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOdatum kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOdatum = CheckDBNull(SelECMDRead("ELOdatum"), enumObjectType.DateType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOablage kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOablage = CheckDBNull(SelECMDRead("ELOablage"), enumObjectType.DateType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELObarcode kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELObarcode = CheckDBNull(SelECMDRead("ELObarcode"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOredat kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOredat = CheckDBNull(SelECMDRead("ELOredat"), enumObjectType.DateType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOrenr kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOrenr = CheckDBNull(SelECMDRead("ELOrenr"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOnetto kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOnetto = CheckDBNull(SelECMDRead("ELOnetto"), enumObjectType.CurType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOwcd kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOwcd = CheckDBNull(SelECMDRead("ELOwcd"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOfällig kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOfällig = CheckDBNull(SelECMDRead("ELOfällig"), enumObjectType.DateType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOkommentar kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOkommentar = CheckDBNull(SelECMDRead("ELOkommentar"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELObenutzer kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELObenutzer = CheckDBNull(SelECMDRead("ELObenutzer"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOfirma kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOfirma = CheckDBNull(SelECMDRead("ELOfirma"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOprojektnr kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOprojektnr = CheckDBNull(SelECMDRead("ELOprojektnr"), enumObjectType.LngType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOadnr kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOadnr = CheckDBNull(SelECMDRead("ELOadnr"), enumObjectType.LngType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOsube kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOsube = CheckDBNull(SelECMDRead("ELOsube"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOwvnr kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOwvnr = CheckDBNull(SelECMDRead("ELOwvnr"), enumObjectType.LngType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOposnr kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOposnr = CheckDBNull(SelECMDRead("ELOposnr"), enumObjectType.LngType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOstatus kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOstatus = CheckDBNull(SelECMDRead("ELOstatus"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOappstatus kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOappstatus = CheckDBNull(SelECMDRead("ELOappstatus"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOtest kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOtest = CheckDBNull(SelECMDRead("ELOtest"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELObemerkungen kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELObemerkungen = CheckDBNull(SelECMDRead("ELObemerkungen"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOaeda kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOaeda = CheckDBNull(SelECMDRead("ELOaeda"), enumObjectType.DateType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOaeuser kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOaeuser = CheckDBNull(SelECMDRead("ELOaeuser"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOerda kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOerda = CheckDBNull(SelECMDRead("ELOerda"), enumObjectType.DateType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOeruser kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOeruser = CheckDBNull(SelECMDRead("ELOeruser"), enumObjectType.StrType)

            ' These two fields exist only through the join. Read_ER_ELO_ER, Insert_ER_ELO and
            ' Update_ER_ELO never touch them.
            mER_ELO._ERerechnungsnr = CheckDBNull(SelECMDRead("ERerechnungsnr"), enumObjectType.StrType)
            mER_ELO._ERzahlbetrag = CheckDBNull(SelECMDRead("ERzahlbetrag"), enumObjectType.CurType)

        Else
            ' A missing id returns Nothing, so callers must test the result before using it.
            mER_ELO = Nothing
        End If

        'UPGRADE_WARNING: Objekt SelECMDRead() kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
        SelECMDRead.Close()
        Return mER_ELO

' On any error the message is shown and the function ends without a Return, so it yields Nothing.
' That is the same result as a missing id, so callers cannot tell the two apart from the return
' value.
L0:
        If SelECMDRead IsNot Nothing AndAlso Not SelECMDRead.IsClosed Then SelECMDRead.Close()
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Read_ER_ELO")

    End Function
    ''' <summary>
    ''' Loads the record linked to an invoice entry by its ELOwvnr/ELOposnr pair. Unlike Read_ER_ELO
    ''' it does not join ER, so _ERerechnungsnr and _ERzahlbetrag stay at Nothing and 0.
    ''' </summary>
    Public Function Read_ER_ELO_ER(nELOwvnr As Long, nELOposnr As Long) As ER_ELO

        Dim SelECMD As OleDb.OleDbCommand
        Dim SelECMDRead As OleDb.OleDbDataReader
        Dim sql As String

        Dim mER_ELO As ER_ELO = New ER_ELO
        'UPGRADE_WARNING: Bei Aktion 1055 In „On Error GoTo“ wird eine Zeilennummer oder ein Bezeichner vorausgesetzt. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        On Error GoTo L0
        ' The two numbers are written into the SQL text instead of being bound as parameters. As
        ' Long values they format as plain integers; for example, 1234 and 5 give "... WHERE
        ' ELOwvnr = 1234 AND ELOposnr = 5".
        sql = String.Format("SELECT * FROM ER_ELO WHERE ELOwvnr = {0} AND ELOposnr = {1}", nELOwvnr, nELOposnr)
        SelECMD = New OleDb.OleDbCommand(sql, gCnn)
        'UPGRADE_WARNING: Objekt SelECMDRead kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
        SelECMDRead = SelECMD.ExecuteReader()
        ' If several records share the pair, only the first one returned is used. The query has no
        ' ORDER BY, so which record that is is not fixed.
        SelECMDRead.Read()

        If SelECMDRead.HasRows Then
            'UPGRADE_WARNING: Objekt SelECMDRead() kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            'UPGRADE_WARNING: Objekt mER_ELO.ELOid kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOid = SelECMDRead("ELOid")
            'UPGRADE_WARNING: Objekt mER_ELO.ELOkurzbezeichnung kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOkurzbezeichnung = CheckDBNull(SelECMDRead("ELOkurzbezeichnung"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOdatum kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOdatum = CheckDBNull(SelECMDRead("ELOdatum"), enumObjectType.DateType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOablage kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOablage = CheckDBNull(SelECMDRead("ELOablage"), enumObjectType.DateType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELObarcode kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELObarcode = CheckDBNull(SelECMDRead("ELObarcode"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOredat kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOredat = CheckDBNull(SelECMDRead("ELOredat"), enumObjectType.DateType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOrenr kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOrenr = CheckDBNull(SelECMDRead("ELOrenr"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOnetto kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOnetto = CheckDBNull(SelECMDRead("ELOnetto"), enumObjectType.CurType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOwcd kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOwcd = CheckDBNull(SelECMDRead("ELOwcd"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOfällig kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOfällig = CheckDBNull(SelECMDRead("ELOfällig"), enumObjectType.DateType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOkommentar kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOkommentar = CheckDBNull(SelECMDRead("ELOkommentar"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELObenutzer kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELObenutzer = CheckDBNull(SelECMDRead("ELObenutzer"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOfirma kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOfirma = CheckDBNull(SelECMDRead("ELOfirma"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOprojektnr kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOprojektnr = CheckDBNull(SelECMDRead("ELOprojektnr"), enumObjectType.LngType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOadnr kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOadnr = CheckDBNull(SelECMDRead("ELOadnr"), enumObjectType.LngType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOsube kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOsube = CheckDBNull(SelECMDRead("ELOsube"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOwvnr kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOwvnr = CheckDBNull(SelECMDRead("ELOwvnr"), enumObjectType.LngType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOposnr kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOposnr = CheckDBNull(SelECMDRead("ELOposnr"), enumObjectType.LngType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOstatus kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOstatus = CheckDBNull(SelECMDRead("ELOstatus"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOappstatus kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOappstatus = CheckDBNull(SelECMDRead("ELOappstatus"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOtest kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOtest = CheckDBNull(SelECMDRead("ELOtest"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELObemerkungen kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELObemerkungen = CheckDBNull(SelECMDRead("ELObemerkungen"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOaeda kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOaeda = CheckDBNull(SelECMDRead("ELOaeda"), enumObjectType.DateType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOaeuser kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOaeuser = CheckDBNull(SelECMDRead("ELOaeuser"), enumObjectType.StrType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOerda kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOerda = CheckDBNull(SelECMDRead("ELOerda"), enumObjectType.DateType)
            'UPGRADE_WARNING: Objekt mER_ELO.ELOeruser kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
            mER_ELO.ELOeruser = CheckDBNull(SelECMDRead("ELOeruser"), enumObjectType.StrType)
        Else
            mER_ELO = Nothing
        End If

        'UPGRADE_WARNING: Objekt SelECMDRead() kann das Standardmember aufrufen und seinen Wert festlegen. Klicken Sie hier für weitere Informationen: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B1"'
        SelECMDRead.Close()
        Return mER_ELO

' As in Read_ER_ELO, an error shows a message and the function returns Nothing, the same result as
' when no record matches.
L0:
        If SelECMDRead IsNot Nothing AndAlso Not SelECMDRead.IsClosed Then SelECMDRead.Close()
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Read_ER_ELO")

    End Function
    ''' <summary>
    ''' Turns each double quote into a single quote in five text fields: benutzer, kommentar,
    ''' kurzbezeichnung, sube and bemerkungen. Other text fields such as ELOrenr or ELObarcode pass
    ''' through unchanged. Example: Lieferung "A" becomes Lieferung 'A'.
    ''' </summary>
    Private Function Replace_Az(ByVal mER_ELO As ER_ELO) As ER_ELO

        ' The function returns the same object it received, not a copy, and the assignments below
        ' act on the caller's instance.
        Replace_Az = mER_ELO

        mER_ELO.ELObenutzer = Replace(mER_ELO.ELObenutzer, Chr(34), "'")
        mER_ELO.ELOkommentar = Replace(mER_ELO.ELOkommentar, Chr(34), "'")
        mER_ELO.ELOkurzbezeichnung = Replace(mER_ELO.ELOkurzbezeichnung, Chr(34), "'")
        mER_ELO.ELOsube = Replace(mER_ELO.ELOsube, Chr(34), "'")
        mER_ELO.ELObemerkungen = Replace(mER_ELO.ELObemerkungen, Chr(34), "'")

    End Function

End Class
