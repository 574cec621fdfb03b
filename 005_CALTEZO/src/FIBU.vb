' Holds one FIBU booking row plus a set of extra in-memory values, and reads and writes that row
' through OleDb on the shared connection gCnn. Insert_FIBU, Update_FIBU and Delete_FIBU work on
' the FIBU table keyed by FIBid. Read_FIBU chooses its WHERE clause from FIBkzEA and fills the
' object it is given. Update_FIBU_guid and Update_FIBU_gebucht first change the booking fields in
' FIBU and then copy FIBgebucht into the ER or AR table, so FIBkzEA and the invoice keys must
' already be set on the object, for example by Read_FIBU. Every method traps errors with On Error
' and shows a message box, then falls out returning False or Nothing.
Imports GCON
Imports gFkt = GCON.syFunktionen
Imports gEn = GCON.syKonstanten.enumObjectType

''' <summary>
''' The methods are instance members but work only on the FIBU passed in as mFIBU, never on Me. Any
''' instance can run them, for example New FIBU().Read_FIBU(x), and the fields of the calling
''' instance play no part.
''' </summary>
Public Class FIBU

#Region "Eigenschaften"

    '20161122
    '20180113 - diverse neue felder zur Übertragung in FIBU-DB
    ' strukturänderung

    Private mFIBid As Long
    ''' <summary>
    ''' Expected values are "*", "E", "A" or "B". Read_FIBU chooses its query from this value, and
    ''' both booking updates use "E" and "A" to decide whether ER or AR is updated as well.
    ''' </summary>
    Private mFIBkzEA As String
    Private mFIBprojektnr, mFIBvertragsnr, mFIBarechnungsnr, mFIBrechnungsnr, mFIBposnr As Long
    Private mFIBadnr, mFIBadnr2 As Long
    Private mFIBuser As String
    Private mFIBdatum As Date
    Private mFIBkzman As String
    Private mFIBstoreid As Long
    ''' <summary>
    ''' Both booking updates write this same value into ERbuchkz or ARKbuchkz, so FIBU and the
    ''' invoice table carry the same mark.
    ''' </summary>
    Private mFIBgebucht As String
    Private mFIBguid As String
    Private mFIBtanimg As Long
    ''' <summary>
    ''' Enters the SQL text through gFkt.StrFld instead of plain concatenation like the other
    ''' numbers.
    ''' </summary>
    Private mFIBsaldo As Decimal

    ' FIBU - Update
    Private m_PJname As String
    ''' <summary>
    ''' These m_ fields are reached only through the underscore properties further down. None of the
    ''' SQL methods in this class reads or writes them.
    ''' </summary>
    Private m_PJkurzzeichen As String
    Private m_PJmandant As String
    Private m_PJsteuertyp, m_PJvbkEN, m_PJvbkAN, m_PJvbkSF, m_PJbank, m_PJbankbic, m_PJbankiban, m_PJbankwortlaut As String
    Private m_ADsube, m_ADsube2, m_ADkonto, m_ADkontoDeb As String
    Private m_ADbank, m_ADbankbic, m_ADbankiban, m_ADstrasse, m_ADland, m_ADplz, m_ADort As String
    Private m_KVKkonto As String

    Private m_ARKmandant, m_ARKvbkSF, m_ARKrechart, m_ARKvertragsart, m_ARKsteuertyp As String
    Private m_ARKbelegnummer As String
    Private m_ARKdatum As Date
    Private m_ARKstoreid, m_ARKstoreid2 As Long
    Private m_ARdocs As Long

    Private m_ERerechnungsnr As String
    Private m_ERdatum As Date
    Private m_ERzahlbetrag As Decimal
    Private m_ERgewgruppe, m_ERgewerknr As String
    Private m_ERstoreid, m_ERstoreid2 As Long
    Private m_ERrechnungsart As String
    Private m_GEWkonto, m_GEWkostst As String
    Private m_ERwvnr, m_ERposnr As Long

    ''' <summary>
    ''' Unassigned, these hold the Date default value.
    ''' </summary>
    Private m_ERfaellig2, m_ERfaellig, m_ERdatbezahlt, m_ERebdatum As Date

    Private m_PJbereich As String ' bereich
    Private m_GEWkosttr, m_GEWnummer, m_GEWbezeichnung As String
    Private m_Netto, m_Brutto As Decimal
    Private m_RENRint As String

    Private m_ERrrBrutto, m_ERrlBrutto, m_ERhrBrutto As Decimal
    Private m_ERfbuser, m_ERfbuser2 As String
    Private m_ERfbdatum, m_ERfbdatum2 As Date

    Private m_ERbemerkung As String


#End Region

    ''' <summary>
    ''' Inserts the passed object as a new FIBU row with the FIBid the caller set; no key is
    ''' generated here. Numeric and date values are concatenated into the SQL between gAZ, while the
    ''' five string columns are bound as parameters.
    ''' </summary>
    Public Function Insert_FIBU(ByVal mFIBU As FIBU) As Boolean

        ' Any runtime error jumps to Err_FIBU. That handler never assigns a return value, so the
        ' function then returns False.
        On Error GoTo Err_FIBU

        Dim strSQL As String
        Dim aCmd As OleDb.OleDbCommand

        strSQL = "INSERT INTO FIBU (FIBid, FIBkzEA, FIBprojektnr, FIBvertragsnr," _
            & " FIBarechnungsnr, FIBrechnungsnr, FIBposnr, FIBadnr, FIBadnr2," _
            & " FIBuser, FIBdatum, FIBkzman, FIBstoreid, FIBgebucht," _
            & " FIBguid, FIBtanimg, FIBsaldo)" _
            & " VALUES (" & gAZ & mFIBU.FIBid & gAZ & ", " _
            & "?, " _
            & gAZ & mFIBU.FIBprojektnr & gAZ & ", " _
            & gAZ & mFIBU.FIBvertragsnr & gAZ & ", " _
            & gAZ & mFIBU.FIBarechnungsnr & gAZ & ", " _
            & gAZ & mFIBU.FIBrechnungsnr & gAZ & ", " _
            & gAZ & mFIBU.FIBposnr & gAZ & ", " _
            & gAZ & mFIBU.FIBadnr & gAZ & ", " _
            & gAZ & mFIBU.FIBadnr2 & gAZ & ", " _
            & "?, " _
            & gAZ & mFIBU.FIBdatum & gAZ & ", " _
            & "?, " _
            & gAZ & mFIBU.FIBstoreid & gAZ & ", " _
            & "?, " _
            & "?, " _
            & gAZ & mFIBU.FIBtanimg & gAZ & ", " _
            & gAZ & gFkt.StrFld(mFIBU.FIBsaldo) & gAZ & ")"

        ' OleDb binds ? markers by position and ignores the @ names. The AddWithValue calls below
        ' must therefore stay in the same order as the ? markers in strSQL.
        aCmd = New OleDb.OleDbCommand(strSQL, gCnn)
        ' If(x, "") turns a Nothing string into an empty string before binding, so every one of
        ' these columns receives text.
        aCmd.Parameters.AddWithValue("@FIBkzEA", If(mFIBU.FIBkzEA, ""))
        aCmd.Parameters.AddWithValue("@FIBuser", If(mFIBU.FIBuser, ""))
        aCmd.Parameters.AddWithValue("@FIBkzman", If(mFIBU.FIBkzman, ""))
        aCmd.Parameters.AddWithValue("@FIBgebucht", If(mFIBU.FIBgebucht, ""))
        aCmd.Parameters.AddWithValue("@FIBguid", If(mFIBU.FIBguid, ""))

        ' The result depends only on gFkt.OleCommand, which receives the command and the table
        ' name.
        If gFkt.OleCommand(aCmd, "FIBU") = False Then Return False
        Return True

        Exit Function

Err_FIBU:

        ' A duplicate key, as judged by gFkt.DupKeyError from the error text, gets its own
        ' message. Any other error shows its number and description. Both paths fall through and
        ' return False.
        If gFkt.DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert FIBU")
        Else
            MsgBox("Fehler: " & CStr(Err.Number) & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert FIBU")
        End If

    End Function

    ''' <summary>
    ''' Fills the passed object from the first FIBU row that matches the key chosen by FIBkzEA, and
    ''' returns that same object. It returns Nothing when no row matches. Because the instance is
    ''' changed in place, the caller's variable also shows the loaded values.
    ''' </summary>
    Public Function Read_FIBU(ByVal mFIBU As FIBU) As FIBU
        On Error GoTo Err_FIBU

        Dim strSQL As String
        Dim aCmd As OleDb.OleDbCommand
        Dim aReader As OleDb.OleDbDataReader

        ' Example: FIBkzEA "E" with FIBrechnungsnr 1200 and FIBposnr 3 gives WHERE FIBkzEA = 'E'
        ' and FIBrechnungsnr = 1200 AND FIBposnr = 3. Any other FIBkzEA, Nothing included, leaves
        ' strSQL unset. Executing then fails into Err_FIBU, and the function returns Nothing.
        Select Case mFIBU.FIBkzEA
            ' "*" looks up by FIBid alone, whatever the row's type. The FIBkzEA loaded below then
            ' replaces the "*".
            Case "*"
                strSQL = "SELECT * FROM FIBU " _
                   & " WHERE FIBid = " & mFIBU.FIBid
            Case "E"
                strSQL = "SELECT * FROM FIBU " _
                   & " WHERE FIBkzEA = 'E' and FIBrechnungsnr = " & mFIBU.FIBrechnungsnr _
                   & " AND FIBposnr = " & mFIBU.FIBposnr
            ' Outgoing rows are matched on both FIBarechnungsnr and FIBvertragsnr. "B" rows below
            ' are matched on FIBvertragsnr only.
            Case "A"
                strSQL = "SELECT * FROM FIBU " _
                   & " WHERE FIBkzEA = 'A' and FIBarechnungsnr = " & mFIBU.FIBarechnungsnr _
                   & " AND FIBvertragsnr = " & mFIBU.FIBvertragsnr
            Case "B"
                strSQL = "SELECT * FROM FIBU " _
                   & " WHERE FIBkzEA = 'B' AND FIBvertragsnr = " & mFIBU.FIBvertragsnr
        End Select

        aCmd = New OleDb.OleDbCommand(strSQL, gCnn)
        aReader = aCmd.ExecuteReader

        ' Read is called only once, so when several rows match, only the first returned row is
        ' used. No ORDER BY fixes which row that is.
        aReader.Read()

        ' HasRows reports whether the query produced any row, which here also means the Read above
        ' landed on one.
        If aReader.HasRows = True Then
            ' Each column passes through gFkt.CheckDBNull with a type tag from enumObjectType that
            ' matches the property's type.
            mFIBU.FIBid = gFkt.CheckDBNull(aReader("FIBid"), gEn.ftLng)
            mFIBU.FIBkzEA = gFkt.CheckDBNull(aReader("FIBkzEA"), gEn.ftStr)
            mFIBU.FIBprojektnr = gFkt.CheckDBNull(aReader("FIBprojektnr"), gEn.ftLng)
            mFIBU.FIBvertragsnr = gFkt.CheckDBNull(aReader("FIBvertragsnr"), gEn.ftLng)
            mFIBU.FIBarechnungsnr = gFkt.CheckDBNull(aReader("FIBarechnungsnr"), gEn.ftLng)
            mFIBU.FIBrechnungsnr = gFkt.CheckDBNull(aReader("FIBrechnungsnr"), gEn.ftLng)
            mFIBU.FIBposnr = gFkt.CheckDBNull(aReader("FIBposnr"), gEn.ftLng)
            mFIBU.FIBadnr = gFkt.CheckDBNull(aReader("FIBadnr"), gEn.ftLng)
            mFIBU.FIBadnr2 = gFkt.CheckDBNull(aReader("FIBadnr2"), gEn.ftLng)
            mFIBU.FIBuser = gFkt.CheckDBNull(aReader("FIBuser"), gEn.ftStr)
            mFIBU.FIBdatum = gFkt.CheckDBNull(aReader("FIBdatum"), gEn.ftDat)
            mFIBU.FIBkzman = gFkt.CheckDBNull(aReader("FIBkzman"), gEn.ftStr)
            mFIBU.FIBstoreid = gFkt.CheckDBNull(aReader("FIBstoreid"), gEn.ftLng)
            mFIBU.FIBgebucht = gFkt.CheckDBNull(aReader("FIBgebucht"), gEn.ftStr)
            mFIBU.FIBguid = gFkt.CheckDBNull(aReader("FIBguid"), gEn.ftStr)
            mFIBU.FIBtanimg = gFkt.CheckDBNull(aReader("FIBtanimg"), gEn.ftLng)
            mFIBU.FIBsaldo = gFkt.CheckDBNull(aReader("FIBsaldo"), gEn.ftDec)


        Else
            ' Only the local reference is cleared. The caller's object keeps its earlier values,
            ' so a miss is seen only through the return value.
            mFIBU = Nothing
        End If

        ' The reader is closed before returning so gCnn is free for the next command, because an
        ' open reader blocks other commands on the same connection.
        aReader.Close()

        Return mFIBU

        Exit Function
Err_FIBU:
        ' After the message the function falls out and returns Nothing.
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_FIBU")

    End Function
    ''' <summary>
    ''' Rewrites every column of the FIBU row that has the same FIBid, FIBid included, which keeps
    ''' its value. The result comes only from gFkt.OleCommand.
    ''' </summary>
    Public Function Update_FIBU(ByVal mFIBU As FIBU) As Boolean

        Dim strSQL As String
        Dim aCmd As OleDb.OleDbCommand
        Dim mFIBU_org As New FIBU

        On Error GoTo Err_FIBU

        ' The ? markers stand for FIBkzEA, FIBuser, FIBkzman, FIBgebucht and FIBguid, in that
        ' order, and the parameters below follow the same order.
        strSQL = "UPDATE FIBU set FIBid = " & gAZ & mFIBU.FIBid & gAZ _
            & ", FIBkzEA = ?" _
            & ", FIBprojektnr = " & gAZ & mFIBU.FIBprojektnr & gAZ _
            & ", FIBvertragsnr = " & gAZ & mFIBU.FIBvertragsnr & gAZ _
            & ", FIBarechnungsnr = " & gAZ & mFIBU.FIBarechnungsnr & gAZ _
            & ", FIBrechnungsnr = " & gAZ & mFIBU.FIBrechnungsnr & gAZ _
            & ", FIBposnr = " & gAZ & mFIBU.FIBposnr & gAZ _
            & ", FIBadnr = " & gAZ & mFIBU.FIBadnr & gAZ _
            & ", FIBadnr2 = " & gAZ & mFIBU.FIBadnr2 & gAZ _
             & ", FIBuser = ?" _
           & ", FIBdatum = " & gAZ & mFIBU.FIBdatum & gAZ _
               & ", FIBkzman = ?" _
               & ", FIBstoreid = " & gAZ & mFIBU.FIBstoreid & gAZ _
            & ", FIBgebucht  = ?" _
            & ", FIBguid = ?" _
            & ", FIBtanimg = " & gAZ & mFIBU.FIBtanimg & gAZ _
            & ", FIBsaldo = " & gAZ & gFkt.StrFld(mFIBU.FIBsaldo) & gAZ _
            & "  WHERE FIBid = " & mFIBU.FIBid

        aCmd = New OleDb.OleDbCommand(strSQL, gCnn)
        aCmd.Parameters.AddWithValue("@FIBkzEA", If(mFIBU.FIBkzEA, ""))
        aCmd.Parameters.AddWithValue("@FIBuser", If(mFIBU.FIBuser, ""))
        aCmd.Parameters.AddWithValue("@FIBkzman", If(mFIBU.FIBkzman, ""))
        aCmd.Parameters.AddWithValue("@FIBgebucht", If(mFIBU.FIBgebucht, ""))
        aCmd.Parameters.AddWithValue("@FIBguid", If(mFIBU.FIBguid, ""))

        If gFkt.OleCommand(aCmd, "FIBU") = False Then Return False

        Return True

        Exit Function
Err_FIBU:

        ' Returns False after the message.
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update FIBU")

    End Function

    ''' <summary>
    ''' Writes FIBgebucht, FIBguid and FIBtanimg for one FIBid, then mirrors FIBgebucht into the
    ''' source invoice. "E" goes to ER.ERbuchkz, "A" goes to AR.ARKbuchkz, and any other type gets
    ''' nothing more. FIBkzEA itself is not written, so it must already hold the row's type.
    ''' </summary>
    Public Function Update_FIBU_guid(ByVal mFIBU As FIBU) As Boolean

        Dim strSQL As String
        Dim aCmd As OleDb.OleDbCommand
        Dim mFIBU_org As New FIBU

        On Error GoTo Err_FIBU

        ' Two ? markers appear here, FIBgebucht and then FIBguid, matching the parameter order
        ' below.
        strSQL = "UPDATE FIBU set FIBgebucht  = ?" _
            & ", FIBguid = ?" _
            & ", FIBtanimg = " & gAZ & mFIBU.FIBtanimg & gAZ _
            & "  WHERE FIBid = " & mFIBU.FIBid

        aCmd = New OleDb.OleDbCommand(strSQL, gCnn)
        aCmd.Parameters.AddWithValue("@FIBgebucht", If(mFIBU.FIBgebucht, ""))
        aCmd.Parameters.AddWithValue("@FIBguid", If(mFIBU.FIBguid, ""))

        ' FIBU is updated first; if that fails, ER and AR stay untouched. The steps run as
        ' separate commands with no transaction here, so a failure in the second step leaves the
        ' FIBU change in place.
        If gFkt.OleCommand(aCmd, "FIBU") = False Then Return False

        'Wenn gebucht dann Kennzeichen auch in ER bzw. AR eintragen
        'Buchkennzeichen
        If mFIBU.FIBkzEA = "E" Then
            ' Example: FIBrechnungsnr 1200 and FIBposnr 3 give WHERE ERwvnr = 1200 AND ERposnr =
            ' 3, with ERbuchkz bound to FIBgebucht. FIBrechnungsnr is matched against ERwvnr.
            strSQL = "UPDATE ER set ERbuchkz = ?" _
                & " WHERE ERwvnr = " & mFIBU.FIBrechnungsnr _
                & " AND ERposnr = " & mFIBU.FIBposnr

            aCmd = New OleDb.OleDbCommand(strSQL, gCnn)
            aCmd.Parameters.AddWithValue("@ERbuchkz", If(mFIBU.FIBgebucht, ""))
            If gFkt.OleCommand(aCmd, "FIBU") = False Then Return False
        End If

        If mFIBU.FIBkzEA = "A" Then
            ' Every AR row with this ARKarechnungsnr receives the mark, whatever contract it
            ' belongs to. For example, FIBarechnungsnr 5001 gives WHERE ARKarechnungsnr = 5001.
            strSQL = "UPDATE AR set ARKbuchkz = ?" _
                & " WHERE ARKarechnungsnr = " & mFIBU.FIBarechnungsnr

            aCmd = New OleDb.OleDbCommand(strSQL, gCnn)
            aCmd.Parameters.AddWithValue("@ARKbuchkz", If(mFIBU.FIBgebucht, ""))
            If gFkt.OleCommand(aCmd, "AR") = False Then Return False
        End If

        ' True means each command that ran reported success.
        Return True

        Exit Function
Err_FIBU:

        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update FIBU_guid")

    End Function
    ''' <summary>
    ''' Follows the same flow as Update_FIBU_guid but also writes FIBuser and FIBdatum to the FIBU
    ''' row. FIBgebucht is again copied into ER for "E" or into AR for "A", and FIBkzEA must already
    ''' hold the row's type.
    ''' </summary>
    Public Function Update_FIBU_gebucht(ByVal mFIBU As FIBU) As Boolean

        Dim strSQL As String
        Dim aCmd As OleDb.OleDbCommand
        Dim mFIBU_org As New FIBU

        On Error GoTo Err_FIBU

        ' The ? markers here are FIBguid, FIBgebucht and FIBuser, which is a different order from
        ' Update_FIBU_guid. The AddWithValue calls below follow this order.
        strSQL = "UPDATE FIBU set FIBguid = ?" _
            & ", FIBtanimg = " & gAZ & mFIBU.FIBtanimg & gAZ _
            & ", FIBgebucht  = ?" _
            & ", FIBuser = ?" _
            & ", FIBdatum = " & gAZ & mFIBU.FIBdatum & gAZ _
            & "  WHERE FIBid = " & mFIBU.FIBid

        aCmd = New OleDb.OleDbCommand(strSQL, gCnn)
        aCmd.Parameters.AddWithValue("@FIBguid", If(mFIBU.FIBguid, ""))
        aCmd.Parameters.AddWithValue("@FIBgebucht", If(mFIBU.FIBgebucht, ""))
        aCmd.Parameters.AddWithValue("@FIBuser", If(mFIBU.FIBuser, ""))

        If gFkt.OleCommand(aCmd, "FIBU") = False Then Return False

        'Wenn gebucht dann Kennzeichen auch in ER bzw. AR eintragen
        'Buchkennzeichen
        If mFIBU.FIBkzEA = "E" Then
            ' This uses the same ER match as Update_FIBU_guid: FIBrechnungsnr against ERwvnr and
            ' FIBposnr against ERposnr.
            strSQL = "UPDATE ER set ERbuchkz = ?" _
                & " WHERE ERwvnr = " & mFIBU.FIBrechnungsnr _
                & " AND ERposnr = " & mFIBU.FIBposnr

            aCmd = New OleDb.OleDbCommand(strSQL, gCnn)
            aCmd.Parameters.AddWithValue("@ERbuchkz", If(mFIBU.FIBgebucht, ""))
            If gFkt.OleCommand(aCmd, "ER") = False Then Return False
        End If

        ' This uses the same AR match as Update_FIBU_guid, so every AR row with this
        ' ARKarechnungsnr is marked.
        If mFIBU.FIBkzEA = "A" Then
            strSQL = "UPDATE AR set ARKbuchkz = ?" _
                & " WHERE ARKarechnungsnr = " & mFIBU.FIBarechnungsnr

            aCmd = New OleDb.OleDbCommand(strSQL, gCnn)
            aCmd.Parameters.AddWithValue("@ARKbuchkz", If(mFIBU.FIBgebucht, ""))
            If gFkt.OleCommand(aCmd, "AR") = False Then Return False
        End If

        Return True

        Exit Function
Err_FIBU:

        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update FIBU_gebucht")

    End Function
    ''' <summary>
    ''' Deletes the FIBU row with the given FIBid; the ER and AR marks set by the booking updates
    ''' are left as they are. Example: FIBid 42 gives DELETE FROM FIBU WHERE FIBid = 42.
    ''' </summary>
    Public Function Delete_FIBU(ByVal mFIBU As FIBU) As Boolean

        On Error GoTo Err_FIBU

        Dim strSQL As String
        Dim aCmd As OleDb.OleDbCommand

        strSQL = "DELETE FROM FIBU " _
            & " WHERE FIBid = " & mFIBU.FIBid

        aCmd = New OleDb.OleDbCommand(strSQL, gCnn)

        If gFkt.OleCommand(aCmd, "FIBU") = False Then Return False

        Return True

        Exit Function

Err_FIBU:
        ' Returns False after the message.
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_FIBU")

    End Function

#Region "Properties"
    ''' <summary>
    ''' These are plain field wrappers without checks. A String property can hold Nothing, which the
    ''' SQL methods turn into an empty string before binding.
    ''' </summary>
    Public Property FIBid() As Long
        Get
            Return mFIBid
        End Get
        Set(ByVal Value As Long)
            mFIBid = Value
        End Set
    End Property

    Public Property FIBkzEA() As String
        Get
            Return mFIBkzEA
        End Get
        Set(ByVal Value As String)
            mFIBkzEA = Value
        End Set
    End Property

    Public Property FIBprojektnr() As Long
        Get
            Return mFIBprojektnr
        End Get
        Set(ByVal Value As Long)
            mFIBprojektnr = Value
        End Set
    End Property

    Public Property FIBvertragsnr() As Long
        Get
            Return mFIBvertragsnr
        End Get
        Set(ByVal Value As Long)
            mFIBvertragsnr = Value
        End Set
    End Property

    Public Property FIBarechnungsnr() As Long
        Get
            Return mFIBarechnungsnr
        End Get
        Set(ByVal Value As Long)
            mFIBarechnungsnr = Value
        End Set
    End Property

    Public Property FIBrechnungsnr() As Long
        Get
            Return mFIBrechnungsnr
        End Get
        Set(ByVal Value As Long)
            mFIBrechnungsnr = Value
        End Set
    End Property

    Public Property FIBposnr() As Long
        Get
            Return mFIBposnr
        End Get
        Set(ByVal Value As Long)
            mFIBposnr = Value
        End Set
    End Property

    Public Property FIBadnr() As Long
        Get
            Return mFIBadnr
        End Get
        Set(ByVal Value As Long)
            mFIBadnr = Value
        End Set
    End Property

    Public Property FIBadnr2() As Long
        Get
            Return mFIBadnr2
        End Get
        Set(ByVal Value As Long)
            mFIBadnr2 = Value
        End Set
    End Property

    Public Property FIBuser() As String
        Get
            Return mFIBuser
        End Get
        Set(ByVal Value As String)
            mFIBuser = Value
        End Set
    End Property

    ''' <summary>
    ''' Unset, this holds the Date default, and that value's text is what Insert and the updates
    ''' write.
    ''' </summary>
    Public Property FIBdatum() As Date
        Get
            Return mFIBdatum
        End Get
        Set(ByVal Value As Date)
            mFIBdatum = Value
        End Set
    End Property

    Public Property FIBkzman() As String
        Get
            Return mFIBkzman
        End Get
        Set(ByVal Value As String)
            mFIBkzman = Value
        End Set
    End Property

    Public Property FIBstoreid() As Long
        Get
            Return mFIBstoreid
        End Get
        Set(ByVal Value As Long)
            mFIBstoreid = Value
        End Set
    End Property


    Public Property FIBgebucht() As String
        Get
            Return mFIBgebucht
        End Get
        Set(ByVal Value As String)
            mFIBgebucht = Value
        End Set
    End Property
    Public Property FIBguid() As String
        Get
            Return mFIBguid
        End Get
        Set(ByVal Value As String)
            mFIBguid = Value
        End Set
    End Property
    Public Property FIBtanimg() As Long
        Get
            Return mFIBtanimg
        End Get
        Set(ByVal Value As Long)
            mFIBtanimg = Value
        End Set
    End Property
    Public Property FIBsaldo() As Decimal
        Get
            Return mFIBsaldo
        End Get
        Set(ByVal Value As Decimal)
            mFIBsaldo = Value
        End Set
    End Property


#End Region
#Region "Properties - FIBuPdate"

    ''' <summary>
    ''' Wrappers for the m_ fields. Setting them changes nothing in the database through this class,
    ''' since no SQL method here reads them.
    ''' </summary>
    Public Property _ADsube() As String
        Get
            Return m_ADsube
        End Get
        Set(ByVal value As String)
            m_ADsube = value
        End Set
    End Property
    Public Property _ADsube2() As String
        Get
            Return m_ADsube2
        End Get
        Set(ByVal value As String)
            m_ADsube2 = value
        End Set
    End Property
    Public Property _ADkonto() As String
        Get
            Return m_ADkonto
        End Get
        Set(ByVal value As String)
            m_ADkonto = value
        End Set
    End Property

    Public Property _ADkontoDeb() As String
        Get
            Return m_ADkontoDeb
        End Get
        Set(ByVal value As String)
            m_ADkontoDeb = value
        End Set
    End Property
    Public Property _ADbank() As String
        Get
            Return m_ADbank
        End Get
        Set(ByVal value As String)
            m_ADbank = value
        End Set
    End Property
    Public Property _ADbankbic() As String
        Get
            Return m_ADbankbic
        End Get
        Set(ByVal value As String)
            m_ADbankbic = value
        End Set
    End Property
    Public Property _ADbankiban() As String
        Get
            Return m_ADbankiban
        End Get
        Set(ByVal value As String)
            m_ADbankiban = value
        End Set
    End Property
    Public Property _ADstrasse() As String
        Get
            Return m_ADstrasse
        End Get
        Set(ByVal value As String)
            m_ADstrasse = value
        End Set
    End Property
    Public Property _ADland() As String
        Get
            Return m_ADland
        End Get
        Set(ByVal value As String)
            m_ADland = value
        End Set
    End Property
    Public Property _ADplz() As String
        Get
            Return m_ADplz
        End Get
        Set(ByVal value As String)
            m_ADplz = value
        End Set
    End Property
    Public Property _ADort() As String
        Get
            Return m_ADort
        End Get
        Set(ByVal value As String)
            m_ADort = value
        End Set
    End Property
    Public Property _KVKkonto() As String
        Get
            Return m_KVKkonto
        End Get
        Set(ByVal value As String)
            m_KVKkonto = value
        End Set
    End Property

    Public Property _ARKmandant() As String
        Get
            Return m_ARKmandant
        End Get
        Set(ByVal value As String)
            m_ARKmandant = value
        End Set
    End Property

    Public Property _ARKvbkSF() As String
        Get
            Return m_ARKvbkSF
        End Get
        Set(ByVal value As String)
            m_ARKvbkSF = value
        End Set
    End Property
    Public Property _ARKrechart() As String
        Get
            Return m_ARKrechart
        End Get
        Set(ByVal value As String)
            m_ARKrechart = value
        End Set
    End Property
    Public Property _ARKvertragsart() As String
        Get
            Return m_ARKvertragsart
        End Get
        Set(ByVal value As String)
            m_ARKvertragsart = value
        End Set
    End Property
    Public Property _ARKsteuertyp() As String
        Get
            Return m_ARKsteuertyp
        End Get
        Set(ByVal value As String)
            m_ARKsteuertyp = value
        End Set
    End Property
    Public Property _ARKbelegnummer() As String
        Get
            Return m_ARKbelegnummer
        End Get
        Set(ByVal value As String)
            m_ARKbelegnummer = value
        End Set
    End Property
    ''' <summary>
    ''' Unset, this holds the Date default value.
    ''' </summary>
    Public Property _ARKdatum() As Date
        Get
            Return m_ARKdatum
        End Get
        Set(ByVal value As Date)
            m_ARKdatum = value
        End Set
    End Property
    Public Property _ARKstoreid() As Long
        Get
            Return m_ARKstoreid
        End Get
        Set(ByVal value As Long)
            m_ARKstoreid = value
        End Set
    End Property
    Public Property _ARKstoreid2() As Long
        Get
            Return m_ARKstoreid2
        End Get
        Set(ByVal value As Long)
            m_ARKstoreid2 = value
        End Set
    End Property
    Public Property _ARdocs() As Long
        Get
            Return m_ARdocs
        End Get
        Set(ByVal value As Long)
            m_ARdocs = value
        End Set
    End Property
    Public Property _ERwvnr() As Long
        Get
            Return m_ERwvnr
        End Get
        Set(ByVal value As Long)
            m_ERwvnr = value
        End Set
    End Property
    Public Property _ERposnr() As Long
        Get
            Return m_ERposnr
        End Get
        Set(ByVal value As Long)
            m_ERposnr = value
        End Set
    End Property
    Public Property _ERgewgruppe() As String
        Get
            Return m_ERgewgruppe
        End Get
        Set(ByVal value As String)
            m_ERgewgruppe = value
        End Set
    End Property
    Public Property _ERgewerknr() As String
        Get
            Return m_ERgewerknr
        End Get
        Set(ByVal value As String)
            m_ERgewerknr = value
        End Set
    End Property
    Public Property _ERerechnungsnr() As String
        Get
            Return m_ERerechnungsnr
        End Get
        Set(ByVal value As String)
            m_ERerechnungsnr = value
        End Set
    End Property
    Public Property _ERdatum() As Date
        Get
            Return m_ERdatum
        End Get
        Set(ByVal value As Date)
            m_ERdatum = value
        End Set
    End Property
    Public Property _ERzahlbetrag() As Decimal
        Get
            Return m_ERzahlbetrag
        End Get
        Set(ByVal value As Decimal)
            m_ERzahlbetrag = value
        End Set
    End Property
    Public Property _ERstoreid() As Long
        Get
            Return m_ERstoreid
        End Get
        Set(ByVal value As Long)
            m_ERstoreid = value
        End Set
    End Property
    Public Property _ERstoreid2() As Long
        Get
            Return m_ERstoreid2
        End Get
        Set(ByVal value As Long)
            m_ERstoreid2 = value
        End Set
    End Property
    Public Property _ERrechnungsart() As String
        Get
            Return m_ERrechnungsart
        End Get
        Set(ByVal value As String)
            m_ERrechnungsart = value
        End Set
    End Property
    Public Property _ERfaellig2() As Date
        Get
            Return m_ERfaellig2
        End Get
        Set(ByVal value As Date)
            m_ERfaellig2 = value
        End Set
    End Property
    Public Property _ERfaellig() As Date
        Get
            Return m_ERfaellig
        End Get
        Set(ByVal value As Date)
            m_ERfaellig = value
        End Set
    End Property
    Public Property _ERdatbezahlt() As Date
        Get
            Return m_ERdatbezahlt
        End Get
        Set(ByVal value As Date)
            m_ERdatbezahlt = value
        End Set
    End Property
    Public Property _ERebdatum() As Date ' eingangsbuch datum
        Get
            Return m_ERebdatum
        End Get
        Set(ByVal value As Date)
            m_ERebdatum = value
        End Set
    End Property
    Public Property _PJbereich() As String ' bereich
        Get
            Return m_PJbereich
        End Get
        Set(ByVal value As String)
            m_PJbereich = value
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
    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal value As String)
            m_PJkurzzeichen = value
        End Set
    End Property
    Public Property _PJvbkEN() As String
        Get
            Return m_PJvbkEN
        End Get
        Set(ByVal value As String)
            m_PJvbkEN = value
        End Set
    End Property
    Public Property _PJvbkAN() As String
        Get
            Return m_PJvbkAN
        End Get
        Set(ByVal value As String)
            m_PJvbkAN = value
        End Set
    End Property
    Public Property _PJvbkSF() As String
        Get
            Return m_PJvbkSF
        End Get
        Set(ByVal value As String)
            m_PJvbkSF = value
        End Set
    End Property
    Public Property _PJmandant() As String
        Get
            Return m_PJmandant
        End Get
        Set(ByVal value As String)
            m_PJmandant = value
        End Set
    End Property
    Public Property _PJsteuertyp() As String
        Get
            Return m_PJsteuertyp
        End Get
        Set(ByVal value As String)
            m_PJsteuertyp = value
        End Set
    End Property
    Public Property _PJbank() As String
        Get
            Return m_PJbank
        End Get
        Set(ByVal value As String)
            m_PJbank = value
        End Set
    End Property
    Public Property _PJbankbic() As String
        Get
            Return m_PJbankbic
        End Get
        Set(ByVal value As String)
            m_PJbankbic = value
        End Set
    End Property
    Public Property _PJbankiban() As String
        Get
            Return m_PJbankiban
        End Get
        Set(ByVal value As String)
            m_PJbankiban = value
        End Set
    End Property
    Public Property _PJbankwortlaut() As String
        Get
            Return m_PJbankwortlaut
        End Get
        Set(ByVal value As String)
            m_PJbankwortlaut = value
        End Set
    End Property
    Public Property _GEWkonto() As String
        Get
            Return m_GEWkonto
        End Get
        Set(ByVal value As String)
            m_GEWkonto = value
        End Set
    End Property

    Public Property _GEWkostst() As String
        Get
            Return m_GEWkostst
        End Get
        Set(ByVal value As String)
            m_GEWkostst = value
        End Set
    End Property
    Public Property _GEWkosttr() As String
        Get
            Return m_GEWkosttr
        End Get
        Set(ByVal value As String)
            m_GEWkosttr = value
        End Set
    End Property
    Public Property _GEWnummer() As String
        Get
            Return m_GEWnummer
        End Get
        Set(ByVal value As String)
            m_GEWnummer = value
        End Set
    End Property
    Public Property _GEWbezeichnung() As String
        Get
            Return m_GEWbezeichnung
        End Get
        Set(ByVal value As String)
            m_GEWbezeichnung = value
        End Set
    End Property
    ''' <summary>
    ''' _Netto and _Brutto are stored separately; setting one does not change the other.
    ''' </summary>
    Public Property _Netto() As Decimal
        Get
            Return m_Netto
        End Get
        Set(ByVal value As Decimal)
            m_Netto = value
        End Set
    End Property
    Public Property _Brutto() As Decimal
        Get
            Return m_Brutto
        End Get
        Set(ByVal value As Decimal)
            m_Brutto = value
        End Set
    End Property
    Public Property _RENRint() As String
        Get
            Return m_RENRint
        End Get
        Set(ByVal value As String)
            m_RENRint = value
        End Set
    End Property
    Public Property _ERrrBrutto() As Decimal 'buchung in RD
        Get
            Return m_ERrrBrutto
        End Get
        Set(ByVal value As Decimal)
            m_ERrrBrutto = value
        End Set
    End Property
    ''' <summary>
    ''' _ERrrBrutto, _ERrlBrutto and _ERhrBrutto are independent Decimal values that stay zero until
    ''' set.
    ''' </summary>
    Public Property _ERrlBrutto() As Decimal
        Get
            Return m_ERrlBrutto
        End Get
        Set(ByVal value As Decimal)
            m_ERrlBrutto = value
        End Set
    End Property
    Public Property _ERhrBrutto() As Decimal
        Get
            Return m_ERhrBrutto
        End Get
        Set(ByVal value As Decimal)
            m_ERhrBrutto = value
        End Set
    End Property
    Public Property _ERfbuser() As String
        Get
            Return m_ERfbuser
        End Get
        Set(ByVal value As String)
            m_ERfbuser = value
        End Set
    End Property
    Public Property _ERfbuser2() As String
        Get
            Return m_ERfbuser2
        End Get
        Set(ByVal value As String)
            m_ERfbuser2 = value
        End Set
    End Property
    Public Property _ERfbdatum() As Date
        Get
            Return m_ERfbdatum
        End Get
        Set(ByVal value As Date)
            m_ERfbdatum = value
        End Set
    End Property
    Public Property _ERfbdatum2() As Date
        Get
            Return m_ERfbdatum2
        End Get
        Set(ByVal value As Date)
            m_ERfbdatum2 = value
        End Set
    End Property
    ''' <summary>
    ''' Stored exactly as given, Nothing included, with no length or content check.
    ''' </summary>
    Public Property _ERbemerkung() As String
        Get
            Return m_ERbemerkung
        End Get
        Set(ByVal value As String)
            m_ERbemerkung = value
        End Set
    End Property

#End Region

End Class
