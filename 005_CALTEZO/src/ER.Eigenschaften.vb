' Gives the ER class its database lookups and its public property surface. Read_ER_Barcode loads
' one ER row, plus ADsube from the joined ADRESSE row, through the shared connection gCnn.
' Read_ER_Dupcheck asks whether some other ER row carries the same ERadnr and ERerechnungsnr. Both
' lookups build an OleDb command on gCnn, read only the first row and close the reader, so gCnn
' must already be open when either is called. Errors are caught with On Error GoTo, shown in a
' message box and turned into Nothing or False instead of being rethrown. Each property below is a
' plain get/set wrapper around an m-prefixed backing field.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Partial Public Class ER

#Region "Methoden"

    ''' <summary>
    ''' Returns a fresh ER filled from the row whose ERprojektlfd equals the argument, or Nothing
    ''' when no row matches or any error occurs, so callers must test the result for Nothing before
    ''' using it. The current instance is not changed; only the returned object carries the data. If
    ''' several rows share the same ERprojektlfd, only the first one the reader delivers is used,
    ''' and the database decides which one that is.
    ''' </summary>
    Public Function Read_ER_Barcode(nERprojektlfd As Long) As ER
        On Error GoTo Err_

        ' Created up front so the field assignments below have a target; it is replaced by Nothing
        ' when the query finds no row.
        Dim mER As New ER
        ' The left join keeps the ER row even when no ADRESSE row has a matching ADadnr, in which
        ' case ADsube arrives as DBNull and is passed through CheckDBNull like every other column.
        Dim Sql As String = "SELECT ER.*, ADRESSE.ADsube FROM ER left join ADRESSE on ER.ERadnr = ADRESSE.ADadnr WHERE ERprojektlfd = " & nERprojektlfd
        Dim cmd As New OleDb.OleDbCommand(Sql, gCnn)
        Dim reader As OleDb.OleDbDataReader = cmd.ExecuteReader
        ' Read advances to the first row if there is one; HasRows below then decides whether the
        ' reader fields can be accessed.
        reader.Read()

        If reader.HasRows Then
            ' Only this subset of columns is copied; every other property, including ERdatum, the
            ' amount fields and the status fields, keeps its type default (0, Nothing, or the zero
            ' Date) on the returned object. Each value goes through CheckDBNull with a type hint
            ' so DBNull columns do not raise conversion errors here.
            mER.ERwvnr = CheckDBNull(reader!ERwvnr, enumObjectType.otNumber)
            mER.ERposnr = CheckDBNull(reader!ERposnr, enumObjectType.otNumber)
            mER.ERprojektnr = CheckDBNull(reader!ERprojektnr, enumObjectType.otNumber)
            mER.ERbaulos = CheckDBNull(reader!ERbaulos, enumObjectType.otString)
            mER.ERgewgruppe = CheckDBNull(reader!ERgewgruppe, enumObjectType.otString)
            mER.ERgewerknr = CheckDBNull(reader!ERgewerknr, enumObjectType.otString)
            ' Copied back from the row even though it equals the search argument, so the returned
            ' object is complete in its key fields.
            mER.ERprojektlfd = CheckDBNull(reader!ERprojektlfd, enumObjectType.otNumber)
            mER.ERadnr = CheckDBNull(reader!ERadnr, enumObjectType.otNumber)
            mER.ERrechnungsart = CheckDBNull(reader!ERrechnungsart, enumObjectType.otString)
            mER.EReavorlagennr = CheckDBNull(reader!EReavorlagennr, enumObjectType.otString)
            mER.ERerechnungsnr = CheckDBNull(reader!ERerechnungsnr, enumObjectType.otString)
            mER.ERgfnummer = CheckDBNull(reader!ERgfnummer, enumObjectType.otNumber)
            mER.ERgfnrpos = CheckDBNull(reader!ERgfnrpos, enumObjectType.otNumber)
            mER.ERstoreid = CheckDBNull(reader!ERstoreid, enumObjectType.otNumber)
            mER.ERgfnummer2 = CheckDBNull(reader!ERgfnummer2, enumObjectType.otNumber)
            mER.ERgfnrpos2 = CheckDBNull(reader!ERgfnrpos2, enumObjectType.otNumber)
            mER.ERstoreid2 = CheckDBNull(reader!ERstoreid2, enumObjectType.otNumber)
            ' The only joined column, stored in the underscore-prefixed property set that holds
            ' values from other tables rather than ER's own columns.
            mER._ADsube = CheckDBNull(reader!ADsube, enumObjectType.otString)
        Else
            ' Signals "not found" to the caller; no message is shown in this case, unlike the
            ' error path below.
            mER = Nothing
        End If

        ' Closes the reader so the shared connection gCnn can run the next command; the connection
        ' itself stays open.
        reader.Close()
        Read_ER_Barcode = mER
        Exit Function

' Any failure from building the command through reading a column ends here: the error number and
' text are shown in a critical message box titled for Read_ER and the function yields Nothing, the
' same result as "not found".
Err_:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ER")
        Read_ER_Barcode = Nothing
    End Function

    ''' <summary>
    ''' Returns True when at least one ER row other than the one identified by nERwvnr and nERposnr
    ''' has the same ERadnr and ERerechnungsnr, so a record can be checked against the table without
    ''' matching itself. The nERdatum argument does not take part in the SQL text that is executed.
    ''' </summary>
    Public Function Read_ER_Dupcheck(nERadnr As Long, nERdatum As Date, nERerechnungsnr As String, nERwvnr As Long, nERposnr As Long) As Boolean
        On Error GoTo Err_

        Dim myDat As String
        If gDBsql = "S" Then
            myDat = "'" & nERdatum.ToShortDateString & "'"
        Else
            myDat = nERdatum.ToString("#MM/dd/yyyy#", System.Globalization.DateTimeFormatInfo.InvariantInfo)
        End If

        ' The exclusion (ERwvnr <> x OR ERposnr <> y) drops only the row where both key parts
        ' match. Example: checking record wvnr 10, posnr 2 with ERadnr 500 and invoice "R-1" finds
        ' an existing row 10/3 because its posnr differs, so the result is True; the row 10/2
        ' itself is skipped, and if it is the only match the result is False.
        Dim Sql As String = "SELECT * FROM ER WHERE ERadnr = " & nERadnr & " AND ERerechnungsnr = ? AND (ERwvnr <> " & nERwvnr & " OR ERposnr <> " & nERposnr & ")"
        Dim cmd As New OleDb.OleDbCommand(Sql, gCnn)
        ' OleDb binds parameters by position, not by name, so this value fills the single "?" in
        ' the WHERE clause and the "@ERerechnungsnr" label has no effect. A Nothing invoice number
        ' is sent as an empty string, so it matches rows whose ERerechnungsnr is an empty string.
        cmd.Parameters.AddWithValue("@ERerechnungsnr", If(nERerechnungsnr, ""))
        Dim reader As OleDb.OleDbDataReader = cmd.ExecuteReader
        ' Only the existence of a row matters; no column is read, so reading the first row and
        ' testing HasRows is enough.
        reader.Read()

        ' HasRows is True as soon as one row satisfies the filter; further duplicates do not
        ' change the result.
        If reader.HasRows Then
            Read_ER_Dupcheck = True
        Else
            Read_ER_Dupcheck = False
        End If

        reader.Close()
        Exit Function

' On any error the message is shown and False is returned, so a caller cannot tell a failed check
' from "no duplicate found" by the return value alone.
Err_:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ER_Dupcheck")
        Read_ER_Dupcheck = False
    End Function

    ''' <summary>
    ''' Replaces every double quote (Chr 34) with a single quote (Chr 39) in fourteen of the string
    ''' properties and returns the same object. Because ER is a class, the instance passed in is
    ''' changed in place as well. The parameter has no declared type, so the member accesses are
    ''' resolved at run time. String properties not listed here, such as ERstatus, ERwcode,
    ''' ERfbUser, ERrevCharge, ERbuchkz and ERzavis, keep their double quotes.
    ''' </summary>
    Private Function Replace_Az(ByVal mER) As ER
        ' VB's Replace changes all occurrences, not just the first; for example, a value with two
        ' double quotes comes back with two single quotes.
        mER.ERbaulos = Replace(mER.ERbaulos, Chr(34), Chr(39))
        mER.ERgewgruppe = Replace(mER.ERgewgruppe, Chr(34), Chr(39))
        mER.ERgewerknr = Replace(mER.ERgewerknr, Chr(34), Chr(39))
        mER.ERrechnungsart = Replace(mER.ERrechnungsart, Chr(34), Chr(39))
        mER.EReavorlagennr = Replace(mER.EReavorlagennr, Chr(34), Chr(39))
        mER.ERerechnungsnr = Replace(mER.ERerechnungsnr, Chr(34), Chr(39))
        ' ERfbUser2 is handled here, while its sibling ERfbUser is not part of this list.
        mER.ERfbUser2 = Replace(mER.ERfbUser2, Chr(34), Chr(39))
        mER.ERgeprueft = Replace(mER.ERgeprueft, Chr(34), Chr(39))
        mER.ERverrechnBem = Replace(mER.ERverrechnBem, Chr(34), Chr(39))
        mER.ERbemerkung = Replace(mER.ERbemerkung, Chr(34), Chr(39))
        mER.ERfreivon = Replace(mER.ERfreivon, Chr(34), Chr(39))
        mER.ERloek = Replace(mER.ERloek, Chr(34), Chr(39))
        mER.ERaeuser = Replace(mER.ERaeuser, Chr(34), Chr(39))
        mER.EReruser = Replace(mER.EReruser, Chr(34), Chr(39))
        Return mER
    End Function
    ''' <summary>
    ''' Leaves the value unchanged unless the global currency code gPJwcd is exactly "CHF" (a
    ''' case-sensitive comparison). For CHF it rounds to the nearest multiple of 0.05.
    ''' </summary>
    Private Function Runden(nWert As Double) As Double
        ' Aug-2024 (Jira BEN-595: Runden auf 5ct)
        If gPJwcd <> "CHF" Then Return nWert
        ' Scaling by 20 turns each 0.05 step into a whole number, so rounding to zero decimals and
        ' dividing back snaps to 5-cent steps. For example, 12.37 becomes 247.4, which rounds to
        ' 247 and gives 12.35; 12.38 becomes 247.6, which rounds to 248 and gives 12.40. The
        ' result is a Double, so callers storing it in the Decimal amount properties convert it on
        ' assignment.
        Return MathRound(nWert * 20, 0) / 20
    End Function

#End Region

#Region "Eigenschaften"
    ''' <summary>
    ''' ERwvnr and ERposnr together identify a record in Read_ER_Dupcheck's self-exclusion, so
    ''' changing either on a loaded object changes which row that check skips.
    ''' </summary>
    Public Property ERwvnr() As Long
        Get
            Return Me.mERwvnr
        End Get
        Set(ByVal value As Long)
            mERwvnr = value
        End Set
    End Property
    Public Property ERposnr() As Long
        Get
            Return Me.mERposnr
        End Get
        Set(ByVal value As Long)
            mERposnr = value
        End Set
    End Property
    Public Property ERprojektnr() As Long
        Get
            Return Me.mERprojektnr
        End Get
        Set(ByVal value As Long)
            mERprojektnr = value
        End Set
    End Property
    Public Property ERbaulos() As String
        Get
            Return Me.mERbaulos
        End Get
        Set(ByVal value As String)
            mERbaulos = value
        End Set
    End Property
    Public Property ERgewgruppe() As String
        Get
            Return Me.mERgewgruppe
        End Get
        Set(ByVal value As String)
            mERgewgruppe = value
        End Set
    End Property
    Public Property ERgewerknr() As String
        Get
            Return Me.mERgewerknr
        End Get
        Set(ByVal value As String)
            mERgewerknr = value
        End Set
    End Property
    ''' <summary>
    ''' Lookup key of Read_ER_Barcode; the value set here is the one that method matches against the
    ''' ERprojektlfd column.
    ''' </summary>
    Public Property ERprojektlfd() As Long
        Get
            Return Me.mERprojektlfd
        End Get
        Set(ByVal value As Long)
            mERprojektlfd = value
        End Set
    End Property
    ''' <summary>
    ''' Compared with the ERadnr column in Read_ER_Dupcheck and joined to ADRESSE.ADadnr in
    ''' Read_ER_Barcode.
    ''' </summary>
    Public Property ERadnr() As Long
        Get
            Return Me.mERadnr
        End Get
        Set(ByVal value As Long)
            mERadnr = value
        End Set
    End Property
    Public Property ERrechnungsart() As String
        Get
            Return Me.mERrechnungsart
        End Get
        Set(ByVal value As String)
            mERrechnungsart = value
        End Set
    End Property
    Public Property EReavorlagennr() As String
        Get
            Return Me.mEReavorlagennr
        End Get
        Set(ByVal value As String)
            mEReavorlagennr = value
        End Set
    End Property
    ''' <summary>
    ''' Matched exactly, as a bound parameter, by Read_ER_Dupcheck, and has double quotes turned
    ''' into single quotes by Replace_Az.
    ''' </summary>
    Public Property ERerechnungsnr() As String
        Get
            Return Me.mERerechnungsnr
        End Get
        Set(ByVal value As String)
            mERerechnungsnr = value
        End Set
    End Property
    ''' <summary>
    ''' Date properties such as this one hold the zero Date value (January 1 of year 1) until they
    ''' are assigned, and Read_ER_Barcode never assigns them.
    ''' </summary>
    Public Property ERdatum() As Date
        Get
            Return Me.mERdatum
        End Get
        Set(ByVal value As Date)
            mERdatum = value
        End Set
    End Property
    ''' <summary>
    ''' The amount properties are Decimal, while Runden works on Double, so values passed between
    ''' them are converted.
    ''' </summary>
    Public Property ERnetto() As Decimal
        Get
            Return Me.mERnetto
        End Get
        Set(ByVal value As Decimal)
            mERnetto = value
        End Set
    End Property
    Public Property ERustproz() As Decimal
        Get
            Return Me.mERustproz
        End Get
        Set(ByVal value As Decimal)
            mERustproz = value
        End Set
    End Property
    Public Property ERust() As Decimal
        Get
            Return Me.mERust
        End Get
        Set(ByVal value As Decimal)
            mERust = value
        End Set
    End Property
    Public Property ERbrutto() As Decimal
        Get
            Return Me.mERbrutto
        End Get
        Set(ByVal value As Decimal)
            mERbrutto = value
        End Set
    End Property
    Public Property ERskontotage1() As Long
        Get
            Return Me.mERskontotage1
        End Get
        Set(ByVal value As Long)
            mERskontotage1 = value
        End Set
    End Property
    Public Property ERskonto1() As Decimal
        Get
            Return Me.mERskonto1
        End Get
        Set(ByVal value As Decimal)
            mERskonto1 = value
        End Set
    End Property
    Public Property ERskontotage2() As Long
        Get
            Return Me.mERskontotage2
        End Get
        Set(ByVal value As Long)
            mERskontotage2 = value
        End Set
    End Property
    Public Property ERskonto2() As Decimal
        Get
            Return Me.mERskonto2
        End Get
        Set(ByVal value As Decimal)
            mERskonto2 = value
        End Set
    End Property
    Public Property ERzahlziel() As Long
        Get
            Return Me.mERzahlziel
        End Get
        Set(ByVal value As Long)
            mERzahlziel = value
        End Set
    End Property
    Public Property ERfaellig() As Date
        Get
            Return Me.mERfaellig
        End Get
        Set(ByVal value As Date)
            mERfaellig = value
        End Set
    End Property
    Public Property ERfaellig2() As Date
        Get
            Return Me.mERfaellig2
        End Get
        Set(ByVal value As Date)
            mERfaellig2 = value
        End Set
    End Property
    ''' <summary>
    ''' Second amount group; together with the third to seventh groups below, it follows the same
    ''' net, tax, gross naming pattern as the first group, each group being three independent
    ''' Decimal properties with no computed link between them.
    ''' </summary>
    Public Property ERnetto2() As Decimal
        Get
            Return Me.mERnetto2
        End Get
        Set(ByVal value As Decimal)
            mERnetto2 = value
        End Set
    End Property
    Public Property ERust2() As Decimal
        Get
            Return Me.mERust2
        End Get
        Set(ByVal value As Decimal)
            mERust2 = value
        End Set
    End Property
    Public Property ERbrutto2() As Decimal
        Get
            Return Me.mERbrutto2
        End Get
        Set(ByVal value As Decimal)
            mERbrutto2 = value
        End Set
    End Property
    ''' <summary>
    ''' One of the string fields cleaned by Replace_Az.
    ''' </summary>
    Public Property ERfbUser2() As String
        Get
            Return Me.mERfbUser2
        End Get
        Set(ByVal value As String)
            mERfbUser2 = value
        End Set
    End Property
    Public Property ERfbDatum2() As Date
        Get
            Return Me.mERfbDatum2
        End Get
        Set(ByVal value As Date)
            mERfbDatum2 = value
        End Set
    End Property
    Public Property ERgeprueft() As String
        Get
            Return Me.mERgeprueft
        End Get
        Set(ByVal value As String)
            mERgeprueft = value
        End Set
    End Property
    Public Property ERgeprueftam() As Date
        Get
            Return Me.mERgeprueftam
        End Get
        Set(ByVal value As Date)
            mERgeprueftam = value
        End Set
    End Property
    ''' <summary>
    ''' Plain Decimal storage; nothing in this class computes or checks its value.
    ''' </summary>
    Public Property ERrueckbehalt() As Decimal
        Get
            Return Me.mERrueckbehalt
        End Get
        Set(ByVal value As Decimal)
            mERrueckbehalt = value
        End Set
    End Property
    Public Property ERverrechnbetr() As Decimal
        Get
            Return Me.mERverrechnbetr
        End Get
        Set(ByVal value As Decimal)
            mERverrechnbetr = value
        End Set
    End Property
    Public Property ERverrechnwv() As Long
        Get
            Return Me.mERverrechnwv
        End Get
        Set(ByVal value As Long)
            mERverrechnwv = value
        End Set
    End Property
    Public Property ERverrechnad() As Long
        Get
            Return Me.mERverrechnad
        End Get
        Set(ByVal value As Long)
            mERverrechnad = value
        End Set
    End Property
    Public Property ERverrechnBem() As String
        Get
            Return Me.mERverrechnBem
        End Get
        Set(ByVal value As String)
            mERverrechnBem = value
        End Set
    End Property
    ''' <summary>
    ''' Third amount group; the setters accept any Decimal, including negatives, without validation.
    ''' </summary>
    Public Property ERnetto3() As Decimal
        Get
            Return Me.mERnetto3
        End Get
        Set(ByVal value As Decimal)
            mERnetto3 = value
        End Set
    End Property
    Public Property ERust3() As Decimal
        Get
            Return Me.mERust3
        End Get
        Set(ByVal value As Decimal)
            mERust3 = value
        End Set
    End Property
    Public Property ERbrutto3() As Decimal
        Get
            Return Me.mERbrutto3
        End Get
        Set(ByVal value As Decimal)
            mERbrutto3 = value
        End Set
    End Property
    Public Property ERnetto4() As Decimal
        Get
            Return Me.mERnetto4
        End Get
        Set(ByVal value As Decimal)
            mERnetto4 = value
        End Set
    End Property
    Public Property ERust4() As Decimal
        Get
            Return Me.mERust4
        End Get
        Set(ByVal value As Decimal)
            mERust4 = value
        End Set
    End Property
    Public Property ERbrutto4() As Decimal
        Get
            Return Me.mERbrutto4
        End Get
        Set(ByVal value As Decimal)
            mERbrutto4 = value
        End Set
    End Property
    Public Property ERnetto5() As Decimal
        Get
            Return Me.mERnetto5
        End Get
        Set(ByVal value As Decimal)
            mERnetto5 = value
        End Set
    End Property
    Public Property ERust5() As Decimal
        Get
            Return Me.mERust5
        End Get
        Set(ByVal value As Decimal)
            mERust5 = value
        End Set
    End Property
    Public Property ERbrutto5() As Decimal
        Get
            Return Me.mERbrutto5
        End Get
        Set(ByVal value As Decimal)
            mERbrutto5 = value
        End Set
    End Property
    Public Property ERnetto6() As Decimal
        Get
            Return Me.mERnetto6
        End Get
        Set(ByVal value As Decimal)
            mERnetto6 = value
        End Set
    End Property
    Public Property ERust6() As Decimal
        Get
            Return Me.mERust6
        End Get
        Set(ByVal value As Decimal)
            mERust6 = value
        End Set
    End Property
    Public Property ERbrutto6() As Decimal
        Get
            Return Me.mERbrutto6
        End Get
        Set(ByVal value As Decimal)
            mERbrutto6 = value
        End Set
    End Property
    Public Property ERnetto7() As Decimal
        Get
            Return Me.mERnetto7
        End Get
        Set(ByVal value As Decimal)
            mERnetto7 = value
        End Set
    End Property
    Public Property ERust7() As Decimal
        Get
            Return Me.mERust7
        End Get
        Set(ByVal value As Decimal)
            mERust7 = value
        End Set
    End Property
    Public Property ERbrutto7() As Decimal
        Get
            Return Me.mERbrutto7
        End Get
        Set(ByVal value As Decimal)
            mERbrutto7 = value
        End Set
    End Property
    Public Property ERzahlbetrag() As Decimal
        Get
            Return Me.mERzahlbetrag
        End Get
        Set(ByVal value As Decimal)
            mERzahlbetrag = value
        End Set
    End Property
    Public Property ERdatbezahlt() As Date
        Get
            Return Me.mERdatbezahlt
        End Get
        Set(ByVal value As Date)
            mERdatbezahlt = value
        End Set
    End Property
    Public Property ERbemerkung() As String
        Get
            Return Me.mERbemerkung
        End Get
        Set(ByVal value As String)
            mERbemerkung = value
        End Set
    End Property
    ''' <summary>
    ''' ERgfnummer, ERgfnrpos and ERstoreid, and their "2" counterparts, are the Long fields
    ''' Read_ER_Barcode fills beyond the key and project columns.
    ''' </summary>
    Public Property ERgfnummer() As Long
        Get
            Return Me.mERgfnummer
        End Get
        Set(ByVal value As Long)
            mERgfnummer = value
        End Set
    End Property
    Public Property ERgfnrpos() As Long
        Get
            Return Me.mERgfnrpos
        End Get
        Set(ByVal value As Long)
            mERgfnrpos = value
        End Set
    End Property
    ''' <summary>
    ''' Loaded by Read_ER_Barcode; 0 after construction if never set.
    ''' </summary>
    Public Property ERstoreid() As Long
        Get
            Return Me.mERstoreid
        End Get
        Set(ByVal value As Long)
            mERstoreid = value
        End Set
    End Property
    Public Property ERgfnummer2() As Long
        Get
            Return Me.mERgfnummer2
        End Get
        Set(ByVal value As Long)
            mERgfnummer2 = value
        End Set
    End Property
    Public Property ERgfnrpos2() As Long
        Get
            Return Me.mERgfnrpos2
        End Get
        Set(ByVal value As Long)
            mERgfnrpos2 = value
        End Set
    End Property
    Public Property ERstoreid2() As Long
        Get
            Return Me.mERstoreid2
        End Get
        Set(ByVal value As Long)
            mERstoreid2 = value
        End Set
    End Property
    ''' <summary>
    ''' Status strings like this one are not touched by Replace_Az, so double quotes in them are
    ''' kept.
    ''' </summary>
    Public Property ERstatus() As String
        Get
            Return Me.mERstatus
        End Get
        Set(ByVal value As String)
            mERstatus = value
        End Set
    End Property
    Public Property EReindat() As Date
        Get
            Return Me.mEReindat
        End Get
        Set(ByVal value As Date)
            mEReindat = value
        End Set
    End Property
    ''' <summary>
    ''' Typed as a full Date, even though only part of the value may be meaningful to callers; the
    ''' setter stores whatever is assigned.
    ''' </summary>
    Public Property ERbuchmon() As Date
        Get
            Return Me.mERbuchmon
        End Get
        Set(ByVal value As Date)
            mERbuchmon = value
        End Set
    End Property
    Public Property ERfreidat() As Date
        Get
            Return Me.mERfreidat
        End Get
        Set(ByVal value As Date)
            mERfreidat = value
        End Set
    End Property
    Public Property ERfreivon() As String
        Get
            Return Me.mERfreivon
        End Get
        Set(ByVal value As String)
            mERfreivon = value
        End Set
    End Property
    Public Property ERdgnrchk() As String
        Get
            Return Me.mERdgnrchk
        End Get
        Set(ByVal value As String)
            mERdgnrchk = value
        End Set
    End Property
    Public Property ERwcode() As String
        Get
            Return Me.mERwcode
        End Get
        Set(ByVal value As String)
            mERwcode = value
        End Set
    End Property
    Public Property ERwkurs() As Decimal
        Get
            Return Me.mERwkurs
        End Get
        Set(ByVal value As Decimal)
            mERwkurs = value
        End Set
    End Property
    Public Property ERprfrist() As Long
        Get
            Return Me.mERprfrist
        End Get
        Set(ByVal value As Long)
            mERprfrist = value
        End Set
    End Property
    Public Property ERebStatus() As String
        Get
            Return Me.mERebStatus
        End Get
        Set(ByVal value As String)
            mERebStatus = value
        End Set
    End Property
    Public Property ERebDatum() As Date
        Get
            Return Me.mERebDatum
        End Get
        Set(ByVal value As Date)
            mERebDatum = value
        End Set
    End Property
    Public Property ERfbStatus() As String
        Get
            Return Me.mERfbStatus
        End Get
        Set(ByVal value As String)
            mERfbStatus = value
        End Set
    End Property
    Public Property ERfbUser() As String
        Get
            Return Me.mERfbUser
        End Get
        Set(ByVal value As String)
            mERfbUser = value
        End Set
    End Property
    Public Property ERfbDatum() As Date
        Get
            Return Me.mERfbDatum
        End Get
        Set(ByVal value As Date)
            mERfbDatum = value
        End Set
    End Property
    ''' <summary>
    ''' Not covered by Replace_Az, unlike ERgeprueft or ERfreivon.
    ''' </summary>
    Public Property ERrevCharge() As String
        Get
            Return Me.mERrevCharge
        End Get
        Set(ByVal value As String)
            mERrevCharge = value
        End Set
    End Property
    Public Property ERbuchkz() As String
        Get
            Return Me.mERbuchkz
        End Get
        Set(ByVal value As String)
            mERbuchkz = value
        End Set
    End Property
    Public Property ERzavis() As String
        Get
            Return Me.mERzavis
        End Get
        Set(ByVal value As String)
            mERzavis = value
        End Set
    End Property
    ''' <summary>
    ''' Declared with different casing from its neighbours; VB names are case-insensitive, so both
    ''' Erbezahlt and ERbezahlt refer to this property. It is the only Integer-typed property here.
    ''' </summary>
    Public Property Erbezahlt As Integer
        Get
            Return Me.mERbezahlt
        End Get
        Set(ByVal value As Integer)
            mERbezahlt = value
        End Set
    End Property
    ''' <summary>
    ''' Last of the status-like strings cleaned by Replace_Az; the audit user fields ERaeuser and
    ''' EReruser below are cleaned too.
    ''' </summary>
    Public Property ERloek() As String
        Get
            Return Me.mERloek
        End Get
        Set(ByVal value As String)
            mERloek = value
        End Set
    End Property
    Public Property ERaeda() As Date
        Get
            Return Me.mERaeda
        End Get
        Set(ByVal value As Date)
            mERaeda = value
        End Set
    End Property
    Public Property ERaeuser() As String
        Get
            Return Me.mERaeuser
        End Get
        Set(ByVal value As String)
            mERaeuser = value
        End Set
    End Property
    Public Property ERerda() As Date
        Get
            Return Me.mERerda
        End Get
        Set(ByVal value As Date)
            mERerda = value
        End Set
    End Property
    Public Property EReruser() As String
        Get
            Return Me.mEReruser
        End Get
        Set(ByVal value As String)
            mEReruser = value
        End Set
    End Property
    ''' <summary>
    ''' ER1net through ERarknr are further plain stored values; nothing in this class derives one
    ''' from another.
    ''' </summary>
    Public Property ER1net() As Decimal
        Get
            Return Me.mER1net
        End Get
        Set(ByVal value As Decimal)
            mER1net = value
        End Set
    End Property
    Public Property ER2net() As Decimal
        Get
            Return Me.mER2net
        End Get
        Set(ByVal value As Decimal)
            mER2net = value
        End Set
    End Property
    Public Property ER1ust() As Decimal
        Get
            Return Me.mER1ust
        End Get
        Set(ByVal value As Decimal)
            mER1ust = value
        End Set
    End Property
    Public Property ER2ust() As Decimal
        Get
            Return Me.mER2ust
        End Get
        Set(ByVal value As Decimal)
            mER2ust = value
        End Set
    End Property
    Public Property ERnavs() As Decimal
        Get
            Return Me.mERnavs
        End Get
        Set(ByVal value As Decimal)
            mERnavs = value
        End Set
    End Property
    ''' <summary>
    ''' Stored independently; setting it does not update any other amount property.
    ''' </summary>
    Public Property ERrrBrutto() As Decimal
        Get
            Return Me.mERrrBrutto
        End Get
        Set(ByVal value As Decimal)
            mERrrBrutto = value
        End Set
    End Property
    Public Property ERrlNetto() As Decimal
        Get
            Return Me.mERrlNetto
        End Get
        Set(ByVal value As Decimal)
            mERrlNetto = value
        End Set
    End Property
    Public Property ERrlUst() As Decimal
        Get
            Return Me.mERrlUst
        End Get
        Set(ByVal value As Decimal)
            mERrlUst = value
        End Set
    End Property
    Public Property ERrlBrutto() As Decimal
        Get
            Return Me.mERrlBrutto
        End Get
        Set(ByVal value As Decimal)
            mERrlBrutto = value
        End Set
    End Property
    Public Property ERhrBrutto() As Decimal
        Get
            Return Me.mERhrBrutto
        End Get
        Set(ByVal value As Decimal)
            mERhrBrutto = value
        End Set
    End Property
    Public Property ERskNetto() As Decimal
        Get
            Return Me.mERskNetto
        End Get
        Set(ByVal value As Decimal)
            mERskNetto = value
        End Set
    End Property
    Public Property ERskUst() As Decimal
        Get
            Return Me.mERskUst
        End Get
        Set(ByVal value As Decimal)
            mERskUst = value
        End Set
    End Property
    Public Property ERskBrutto() As Decimal
        Get
            Return Me.mERskBrutto
        End Get
        Set(ByVal value As Decimal)
            mERskBrutto = value
        End Set
    End Property
    ''' <summary>
    ''' Last property of the ER record's own columns; the underscore-prefixed properties that follow
    ''' carry values from other tables.
    ''' </summary>
    Public Property ERarknr() As Long
        Get
            Return Me.mERarknr
        End Get
        Set(ByVal value As Long)
            mERarknr = value
        End Set
    End Property
    ''' <summary>
    ''' Filled by Read_ER_Barcode from the joined ADRESSE row; it may come back as whatever
    ''' CheckDBNull returns for a missing address.
    ''' </summary>
    Public Property _ADsube() As String
        Get
            Return Me.m_ADsube
        End Get
        Set(ByVal value As String)
            m_ADsube = value
        End Set
    End Property
    ''' <summary>
    ''' Underscore-prefixed values like this one are not set by any method in this class; whoever
    ''' assigns them owns their consistency with the ER fields.
    ''' </summary>
    Public Property _GEWbezeichnung() As String
        Get
            Return Me.m_GEWbezeichnung
        End Get
        Set(ByVal value As String)
            m_GEWbezeichnung = value
        End Set
    End Property
    Public Property _GEWnummer() As String
        Get
            Return Me.m_GEWnummer
        End Get
        Set(ByVal value As String)
            m_GEWnummer = value
        End Set
    End Property
    Public Property _PJname() As String
        Get
            Return Me.m_PJname
        End Get
        Set(ByVal value As String)
            m_PJname = value
        End Set
    End Property
    Public Property _PJkurzzeichen() As String
        Get
            Return Me.m_PJkurzzeichen
        End Get
        Set(ByVal value As String)
            m_PJkurzzeichen = value
        End Set
    End Property
    Public Property _PJbereich() As String
        Get
            Return Me.m_PJbereich
        End Get
        Set(ByVal value As String)
            m_PJbereich = value
        End Set
    End Property
    ''' <summary>
    ''' Decimal values from the joined tables are stored as given, with no rounding through Runden.
    ''' </summary>
    Public Property _WVhaftrl() As Decimal
        Get
            Return Me.m_WVhaftrl
        End Get
        Set(ByVal value As Decimal)
            m_WVhaftrl = value
        End Set
    End Property
    Public Property _WVhaftrlbez() As String
        Get
            Return Me.m_WVhaftrlbez
        End Get
        Set(ByVal value As String)
            m_WVhaftrlbez = value
        End Set
    End Property
    Public Property _WVeinbehalte() As Decimal
        Get
            Return Me.m_WVeinbehalte
        End Get
        Set(ByVal value As Decimal)
            m_WVeinbehalte = value
        End Set
    End Property
    Public Property _WVustproz() As Decimal
        Get
            Return Me.m_WVustproz
        End Get
        Set(ByVal value As Decimal)
            m_WVustproz = value
        End Set
    End Property
    ''' <summary>
    ''' Address-derived string fields such as this one and the _ADbank group below are not cleaned
    ''' by Replace_Az.
    ''' </summary>
    Public Property _ADznf1() As String
        Get
            Return Me.m_ADznf1
        End Get
        Set(ByVal value As String)
            m_ADznf1 = value
        End Set
    End Property
    Public Property _ADvnf2() As String
        Get
            Return Me.m_ADvnf2
        End Get
        Set(ByVal value As String)
            m_ADvnf2 = value
        End Set
    End Property
    Public Property _ADbank() As String
        Get
            Return Me.m_ADbank
        End Get
        Set(ByVal value As String)
            m_ADbank = value
        End Set
    End Property
    Public Property _ADbankblz() As String
        Get
            Return Me.m_ADbankblz
        End Get
        Set(ByVal value As String)
            m_ADbankblz = value
        End Set
    End Property
    Public Property _ADbankbic() As String
        Get
            Return Me.m_ADbankbic
        End Get
        Set(ByVal value As String)
            m_ADbankbic = value
        End Set
    End Property
    Public Property _ADbankkonto() As String
        Get
            Return Me.m_ADbankkonto
        End Get
        Set(ByVal value As String)
            m_ADbankkonto = value
        End Set
    End Property
    Public Property _ADbankiban() As String
        Get
            Return Me.m_ADbankiban
        End Get
        Set(ByVal value As String)
            m_ADbankiban = value
        End Set
    End Property
    ''' <summary>
    ''' Plain string storage, empty (Nothing) until a caller assigns it.
    ''' </summary>
    Public Property _PJmandant() As String
        Get
            Return Me.m_PJmandant
        End Get
        Set(ByVal value As String)
            m_PJmandant = value
        End Set
    End Property
    Public Property _PJbank() As String
        Get
            Return Me.m_PJbank
        End Get
        Set(ByVal value As String)
            m_PJbank = value
        End Set
    End Property
    ''' <summary>
    ''' Last of the underscore-prefixed properties; like the others, it is only a stored value with
    ''' no side effects on get or set.
    ''' </summary>
    Public Property _PJbankblz() As String
        Get
            Return Me.m_PJbankblz
        End Get
        Set(ByVal value As String)
            m_PJbankblz = value
        End Set
    End Property
#End Region


End Class
