' Maps rows of the PROJEKT_AD table onto an object and reads and writes them through OleDb
' commands built as strings on the shared connection gCnn. Seven columns form the key used by
' Read_PROJEKT_AD, by Delete_PROJEKT_AD and by the WHERE clause of Update_PROJEKT_AD:
' PJAprojektnr, PJAadnr, PJAadnr2, PJAarbeiten, PJAwvnr, PJAgewgruppe and PJAgewerknr. Both
' inserts and the update first normalize PJAloek and replace double quotes in the object they are
' given, so the caller's object changes too. Update re-reads the stored row to compare change
' stamps before it writes. When Insert_PROJEKT_AD_WV hits a duplicate key, it reads the existing
' row and updates it instead. Errors are reported in message boxes and reach callers mostly as
' False or Nothing.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Instance methods use no state of the instance they are called on, so they are called on any
''' instance, such as a fresh New PROJEKT_AD, and the record travels as an argument.
''' </summary>
Public Class PROJEKT_AD
    ''' <summary>
    ''' Backing fields for the PROJEKT_AD columns. Read_PROJEKT_AD fills each one by column name and
    ''' the write methods send them back. A new column therefore needs a field, a property, a line
    ''' in both reads and entries in the INSERT and UPDATE strings.
    ''' </summary>
    Private mPJAprojektnr As Long
    Private mPJAadnr As Long
    Private mPJAadnr2 As Long
    Private mPJAarbeiten As String
    Private mPJAarbeitenText As String
    ''' <summary>
    ''' These flags go into INSERT and UPDATE without delimiters, unlike the other columns.
    ''' </summary>
    Private mPJAkzdruck As Boolean
    Private mPJAkzmail As Boolean
    Private mPJAkzvtl2 As Boolean
    Private mPJAkzvtl3 As Boolean
    Private mPJAkzqrc As Boolean
    Private mPJAbemerkungen As String
    Private mPJAzusatz As String
    Private mPJAwvnr As Long
    Private mPJAsort As Long
    Private mPJAgruppe As String
    Private mPJAloek As String
    ''' <summary>
    ''' Insert sets both stamp pairs to Now() and gWinUser. Update refreshes only PJAaeda and
    ''' PJAaeuser, so the er pair keeps the values from creation and the ae pair those of the last
    ''' write.
    ''' </summary>
    Private mPJAaeda As Date
    Private mPJAaeuser As String
    Private mPJAerda As Date
    Private mPJAeruser As String

    ''' <summary>
    ''' Values from joined tables, not columns of PROJEKT_AD, so no write method stores them.
    ''' Read_PROJEKT_AD fills the two ADsube values, PJland, the two WV values and GEWbezeichnung.
    ''' Read_PROJEKT_AD_WV fills only PJland. Neither read fills m_ADemail, m_ADemail2 or
    ''' m_PJkurzzeichen.
    ''' </summary>
    Private m_ADsube As String
    Private m_ADsube2 As String
    Private m_ADemail As String
    Private m_ADemail2 As String
    Private m_PJkurzzeichen As String
    Private m_PJland As String
    Private m_WVgewgruppe As String
    Private m_WVarbeiten As String
    Private m_GEWbezeichnung As String
    ''' <summary>
    ''' These two String fields complete the seven-column key; in key comparisons they are wrapped
    ''' in single quotes and passed through SqlText.
    ''' </summary>
    Private mPJAgewgruppe As String
    Private mPJAgewerknr As String

    ''' <summary>
    ''' Deletes the rows that match all seven key values of the given object. Only the key
    ''' properties are read, so the other fields may hold anything. Numbers are inserted unquoted;
    ''' text parts go in single quotes, with any embedded quote doubled by SqlText. The result is
    ''' whatever OleCommand reports, and a raised error shows a message box and returns False.
    ''' </summary>
    Public Function Delete_PROJEKT_AD( _
                            ByVal mPROJEKT_AD As PROJEKT_AD _
                            ) As Boolean
        Dim Cmd As OleDb.OleDbCommand
        Dim cmdString As String

        On Error GoTo Err_Delete_PROJEKT_AD

        cmdString = "DELETE FROM PROJEKT_AD" & _
                    " WHERE " & _
                        "PJAprojektnr = " & mPROJEKT_AD.PJAprojektnr & _
                        " AND PJAadnr = " & mPROJEKT_AD.PJAadnr & _
                        " AND PJAadnr2 = " & mPROJEKT_AD.PJAadnr2 & _
                        " AND PJAarbeiten = '" & SqlText(mPROJEKT_AD.PJAarbeiten, "'") & "'" & _
                        " AND PJAwvnr = " & mPROJEKT_AD.PJAwvnr & _
                        " AND PJAgewgruppe = '" & SqlText(mPROJEKT_AD.PJAgewgruppe, "'") & "'" & _
                        " AND PJAgewerknr = '" & SqlText(mPROJEKT_AD.PJAgewerknr, "'") & "'"
        Cmd = New OleDb.OleDbCommand(cmdString, gCnn)

        If Not OleCommand(Cmd, "PROJEKT_AD") Then Return False

        Return True

Err_Delete_PROJEKT_AD:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, _
                    "Fehler in Delete_PROJEKT_AD")
        Delete_PROJEKT_AD = False

    End Function
    ''' <summary>
    ''' Writes every column of mPROJEKT_AD into the row found by the x arguments, which must be the
    ''' key the row had when it was read. The object's own key properties go into SET, so the key
    ''' can change in the same statement. Example: read a row with PJAwvnr 5, set the object's
    ''' PJAwvnr to 7 and call with xWvnr 5; the row is stored under 7 afterwards.
    ''' </summary>
    Public Function Update_PROJEKT_AD( _
                            ByVal mPROJEKT_AD As PROJEKT_AD, _
                            ByVal xProjektnr As Long, _
                            ByVal xAdnr As Long, _
                            ByVal xAdnr2 As Long, _
                            ByVal xArbeiten As String, _
                            ByVal xWvnr As Long, _
                            ByVal xPJAgewgruppe As String, _
                            ByVal xPJAgewerknr As String _
                            ) As Boolean
        Dim Cmd As OleDb.OleDbCommand
        Dim cmdString As String
        ' Serves only as the receiver for Read_PROJEKT_AD and is then replaced by its result.
        Dim oldPROJEKT_AD As New PROJEKT_AD

        On Error GoTo Err_Update_PROJEKT_AD

        With oldPROJEKT_AD
            ' Re-reads the stored row by the old key. If nothing matches, Read returns Nothing,
            ' the field access on the next line raises, and the handler returns False without
            ' writing.
            oldPROJEKT_AD = .Read_PROJEKT_AD(xProjektnr, xAdnr, xAdnr2, xArbeiten, xWvnr, xPJAgewgruppe, xPJAgewerknr)
            ' CheckAEDA gets the stored PJAaeda and the one the caller's object carries. Every
            ' write in this class sets PJAaeda to Now(), so a row rewritten after the caller read
            ' it shows a different value here. When CheckAEDA returns False, nothing is written.
            If Not CheckAEDA(oldPROJEKT_AD.mPJAaeda, mPROJEKT_AD.PJAaeda) Then
                Return False
            End If
        End With

        ' Only "*" is kept; any other value, including empty or Nothing, becomes a single space.
        ' For example, "x" and "" both become " ".
        If mPROJEKT_AD.PJAloek <> "*" Then
            mPROJEKT_AD.PJAloek = " "
        End If

        ' Replace_Az changes the caller's object in place, and its return value is ignored.
        Replace_Az(mPROJEKT_AD)

        ' Text values are delimited by gAZ and passed through SqlText with gAZ, numbers are
        ' wrapped in gAZ as well, and the flags go in bare as -1 or 0. Dates are concatenated as
        ' text, so their format follows the current culture. The WHERE clause quotes its text key
        ' parts with a single quote instead of gAZ.
        cmdString = "UPDATE PROJEKT_AD set " & _
                        "PJAprojektnr = " & gAZ & mPROJEKT_AD.PJAprojektnr & gAZ & ", " & _
                        "PJAadnr = " & gAZ & mPROJEKT_AD.PJAadnr & gAZ & ", " & _
                        "PJAadnr2 = " & gAZ & mPROJEKT_AD.PJAadnr2 & gAZ & ", " & _
                        "PJAarbeiten = " & gAZ & SqlText(mPROJEKT_AD.PJAarbeiten, gAZ) & gAZ & ", " & _
                        "PJAarbeitenText = " & gAZ & SqlText(mPROJEKT_AD.PJAarbeitenText, gAZ) & gAZ & ", " & _
                        "PJAkzdruck = " & mPROJEKT_AD.PJAkzdruck & ", " & _
                        "PJAkzmail = " & mPROJEKT_AD.PJAkzmail & ", " & _
                        "PJAkzvtl2 = " & mPROJEKT_AD.PJAkzvtl2 & ", " & _
                        "PJAkzvtl3 = " & mPROJEKT_AD.PJAkzvtl3 & ", " & _
                        "PJAkzqrc = " & mPROJEKT_AD.PJAkzqrc & ", " & _
                        "PJAbemerkungen = " & gAZ & SqlText(mPROJEKT_AD.PJAbemerkungen, gAZ) & gAZ & ", " & _
                        "PJAzusatz = " & gAZ & SqlText(mPROJEKT_AD.PJAzusatz, gAZ) & gAZ & ", " & _
                        "PJAwvnr = " & gAZ & mPROJEKT_AD.PJAwvnr & gAZ & ", " & _
                        "PJAsort = " & gAZ & mPROJEKT_AD.PJAsort & gAZ & ", " & _
                        "PJAgruppe = " & gAZ & SqlText(mPROJEKT_AD.PJAgruppe, gAZ) & gAZ & ", " & _
                        "PJAgewgruppe = " & gAZ & SqlText(mPROJEKT_AD.PJAgewgruppe, gAZ) & gAZ & ", " & _
                        "PJAgewerknr= " & gAZ & SqlText(mPROJEKT_AD.PJAgewerknr, gAZ) & gAZ & ", " & _
                        "PJAloek = " & gAZ & mPROJEKT_AD.PJAloek & gAZ & ", " & _
                        "PJAaeda = " & gAZ & Now() & gAZ & ", " & _
                        "PJAaeuser = " & gAZ & gWinUser & gAZ & ", " & _
                        "PJAerda = " & gAZ & mPROJEKT_AD.PJAerda & gAZ & ", " & _
                        "PJAeruser = " & gAZ & SqlText(mPROJEKT_AD.PJAeruser, gAZ) & gAZ & "  " & _
                    "WHERE " & _
                        "PJAprojektnr = " & xProjektnr & _
                        " AND PJAadnr = " & xAdnr & _
                        " AND PJAadnr2 = " & xAdnr2 & _
                        " AND PJAarbeiten = '" & SqlText(xArbeiten, "'") & "'" & _
                        " AND PJAwvnr = " & xWvnr & _
                        " AND PJAgewgruppe = '" & SqlText(xPJAgewgruppe, "'") & "'" & _
                        " AND PJAgewerknr = '" & SqlText(xPJAgewerknr, "'") & "'"

        Cmd = New OleDb.OleDbCommand(cmdString, gCnn)

        If Not OleCommand(Cmd, "PROJEKT_AD") Then Return False

        Return True

Err_Update_PROJEKT_AD:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, _
                    "Fehler in Update PROJEKT_AD")
        Update_PROJEKT_AD = False

    End Function
    ''' <summary>
    ''' Inserts mPROJEKT_AD as a new row and returns True on success. Both stamp pairs are set to
    ''' Now() and gWinUser, so the object's PJAaeda, PJAaeuser, PJAerda and PJAeruser are ignored.
    ''' With nQuiet the command runs directly, and a duplicate key returns False without a message;
    ''' other errors still show one.
    ''' </summary>
    Public Function Insert_PROJEKT_AD( _
                             ByVal mPROJEKT_AD As PROJEKT_AD, _
                             Optional ByVal nQuiet As Boolean = False _
                             ) As Boolean
        Dim Cmd As OleDb.OleDbCommand
        Dim cmdString As String

        On Error GoTo Err_Insert_PROJEKT_AD

        If mPROJEKT_AD.PJAloek <> "*" Then
            mPROJEKT_AD.PJAloek = " "
        End If

        Replace_Az(mPROJEKT_AD)

        ' When the program option PARKM5.x4 is "A", a row with PJAwvnr above zero gets PJAarbeiten
        ' "0". For example, PJAwvnr 12 with PJAarbeiten "ABC" is stored as "0". Because
        ' PJAarbeiten is a key part, this changes the key the row is stored under, and the
        ' caller's object carries "0" afterwards. VB's And evaluates both sides.
        If Programmoptionen.PARKM5.x4 = "A" And mPROJEKT_AD.PJAwvnr > 0 Then
            mPROJEKT_AD.PJAarbeiten = "0"
        End If

        cmdString = "INSERT INTO PROJEKT_AD" & _
                        " (PJAprojektnr, PJAadnr, PJAadnr2, PJAarbeiten, PJAarbeitenText, PJAkzdruck, PJAkzmail, PJAkzvtl2, PJAkzvtl3, PJAkzqrc, PJAbemerkungen, PJAzusatz, PJAwvnr, PJAgruppe, PJAgewgruppe, PJAgewerknr, PJAsort, PJAloek, PJAaeda, PJAaeuser, PJAerda, PJAeruser)" & _
                    " VALUES (" & _
                        gAZ & mPROJEKT_AD.PJAprojektnr & gAZ & ", " & _
                        gAZ & mPROJEKT_AD.PJAadnr & gAZ & ", " & _
                        gAZ & mPROJEKT_AD.PJAadnr2 & gAZ & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAarbeiten, gAZ) & gAZ & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAarbeitenText, gAZ) & gAZ & ", " & _
                        mPROJEKT_AD.PJAkzdruck & ", " & _
                        mPROJEKT_AD.PJAkzmail & ", " & _
                        mPROJEKT_AD.PJAkzvtl2 & ", " & _
                        mPROJEKT_AD.PJAkzvtl3 & ", " & _
                        mPROJEKT_AD.PJAkzqrc & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAbemerkungen, gAZ) & gAZ & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAzusatz, gAZ) & gAZ & ", " &
                        gAZ & mPROJEKT_AD.PJAwvnr & gAZ & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAgruppe, gAZ) & gAZ & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAgewgruppe, gAZ) & gAZ & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAgewerknr, gAZ) & gAZ & ", " & _
                        gAZ & mPROJEKT_AD.PJAsort & gAZ & ", " & _
                        gAZ & mPROJEKT_AD.PJAloek & gAZ & ", " & _
                        gAZ & Now() & gAZ & ", " & _
                        gAZ & gWinUser & gAZ & ", " & _
                        gAZ & Now() & gAZ & ", " & _
                        gAZ & gWinUser & gAZ & ")"

        Cmd = New OleDb.OleDbCommand(cmdString, gCnn)

        ' Without nQuiet the command goes through OleCommand, and a False from it is returned as
        ' is. With nQuiet it runs directly, so a failure raises into the handler below.
        If Not nQuiet Then
            If Not OleCommand(Cmd, "PROJEKT_AD") Then Return False
        Else
            Cmd.ExecuteNonQuery()
        End If

        Return True

Err_Insert_PROJEKT_AD:
        ' DupKeyError decides from the error text whether the insert hit an existing key, and only
        ' that case honours nQuiet.
        If DupKeyError(Err.Description) Then
            If Not nQuiet Then
                MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, _
                       "Fehler in Insert PROJEKT_AD")
            End If
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, _
                    "Fehler in Insert PROJEKT_AD")
            Return False
        End If

    End Function
    ''' <summary>
    ''' Inserts like Insert_PROJEKT_AD, but it always runs the command directly and never reports a
    ''' duplicate key. xWvnr is used only on the duplicate path in the handler. Here the PARKM5 rule
    ''' runs before Replace_Az, which changes nothing because "0" contains no quote.
    ''' </summary>
    Public Function Insert_PROJEKT_AD_WV( _
                             ByVal mPROJEKT_AD As PROJEKT_AD, _
                             ByVal xWvnr As Long) As Boolean
        Dim Cmd As OleDb.OleDbCommand
        Dim cmdString As String

        On Error GoTo Err_Insert_PROJEKT_AD_WV

        If mPROJEKT_AD.PJAloek <> "*" Then
            mPROJEKT_AD.PJAloek = " "
        End If

        If Programmoptionen.PARKM5.x4 = "A" And mPROJEKT_AD.PJAwvnr > 0 Then
            mPROJEKT_AD.PJAarbeiten = "0"
        End If

        Replace_Az(mPROJEKT_AD)

        cmdString = "INSERT INTO PROJEKT_AD" & _
                        " (PJAprojektnr, PJAadnr, PJAadnr2, PJAarbeiten, PJAarbeitenText, PJAkzdruck, PJAkzmail, PJAkzvtl2, PJAkzvtl3, PJAkzqrc, PJAbemerkungen, PJAzusatz, PJAwvnr, PJAgruppe, PJAgewgruppe, PJAgewerknr, PJAsort, PJAloek, PJAaeda, PJAaeuser, PJAerda, PJAeruser)" & _
                    " VALUES (" & _
                        gAZ & mPROJEKT_AD.PJAprojektnr & gAZ & ", " & _
                        gAZ & mPROJEKT_AD.PJAadnr & gAZ & ", " & _
                        gAZ & mPROJEKT_AD.PJAadnr2 & gAZ & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAarbeiten, gAZ) & gAZ & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAarbeitenText, gAZ) & gAZ & ", " & _
                        mPROJEKT_AD.PJAkzdruck & ", " & _
                        mPROJEKT_AD.PJAkzmail & ", " & _
                        mPROJEKT_AD.PJAkzvtl2 & ", " & _
                        mPROJEKT_AD.PJAkzvtl3 & ", " & _
                        mPROJEKT_AD.PJAkzqrc & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAbemerkungen, gAZ) & gAZ & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAzusatz, gAZ) & gAZ & ", " &
                        gAZ & mPROJEKT_AD.PJAwvnr & gAZ & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAgruppe, gAZ) & gAZ & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAgewgruppe, gAZ) & gAZ & ", " & _
                        gAZ & SqlText(mPROJEKT_AD.PJAgewerknr, gAZ) & gAZ & ", " & _
                        gAZ & mPROJEKT_AD.PJAsort & gAZ & ", " & _
                        gAZ & mPROJEKT_AD.PJAloek & gAZ & ", " & _
                        gAZ & Now() & gAZ & ", " & _
                        gAZ & gWinUser & gAZ & ", " & _
                        gAZ & Now() & gAZ & ", " & _
                        gAZ & gWinUser & gAZ & ")"

        Cmd = New OleDb.OleDbCommand(cmdString, gCnn)

        ' A duplicate key raises here and continues in the handler, which turns the insert into an
        ' update of the existing row.
        Cmd.ExecuteNonQuery()

        Return True

Err_Insert_PROJEKT_AD_WV:
        ' On a duplicate key the existing row is read back by the key of mPROJEKT_AD, given
        ' PJAwvnr = xWvnr and written with Update_PROJEKT_AD. The result of the update is
        ' returned on this path. mPROJEKT_AD is ByVal, so reassigning it here leaves the
        ' caller's variable on the object it passed.
        If DupKeyError(Err.Description) Then
            ' If the read returns Nothing, the next assignment raises inside the handler, so that
            ' error goes to the caller instead of a message box.
            With mPROJEKT_AD
                mPROJEKT_AD = .Read_PROJEKT_AD(mPROJEKT_AD.PJAprojektnr, mPROJEKT_AD.PJAadnr, _
                                mPROJEKT_AD.PJAadnr2, mPROJEKT_AD.PJAarbeiten, _
                                mPROJEKT_AD.PJAwvnr, mPROJEKT_AD.PJAgewgruppe, _
                                mPROJEKT_AD.PJAgewerknr)
                ' On this path the stored row's values are written back with only PJAwvnr changed
                ' to xWvnr. The other values the caller passed are not used, and Update refreshes
                ' PJAaeda and PJAaeuser.
                mPROJEKT_AD.PJAwvnr = xWvnr
                ' .PJAwvnr is the passed object's contract number, which is the stored row's key.
                Insert_PROJEKT_AD_WV = .Update_PROJEKT_AD(mPROJEKT_AD, mPROJEKT_AD.PJAprojektnr, mPROJEKT_AD.PJAadnr, _
                                    mPROJEKT_AD.PJAadnr2, mPROJEKT_AD.PJAarbeiten, _
                                    .PJAwvnr, mPROJEKT_AD.PJAgewgruppe, _
                                    mPROJEKT_AD.PJAgewerknr)
            End With
            Return Insert_PROJEKT_AD_WV
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, _
                    "Fehler in Insert PROJEKT_AD_WV")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns the row with the given seven key values, enriched with PJland, both ADsube values,
    ''' WVgewgruppe, WVarbeiten and GEWbezeichnung. It returns Nothing when no row matches or an
    ''' error occurs. Left joins keep the row when a related record is missing; those columns then
    ''' come back as DBNull and pass through CheckDBNull like every other column. The reader is
    ''' closed on both paths.
    ''' </summary>
    Public Function Read_PROJEKT_AD( _
                            ByVal nPJAprojektnr As Long, _
                            ByVal nPJAadnr As Long, _
                            ByVal nPJAadnr2 As Long, _
                            ByVal nPJAarbeiten As String, _
                            ByVal nPJAwvnr As Long, _
                            ByVal nPJAgewgruppe As String, _
                            ByVal nPJAgewerknr As String _
                            ) As PROJEKT_AD
        Dim Cmd As OleDb.OleDbCommand
        Dim Rdr As OleDb.OleDbDataReader
        Dim mPROJEKT_AD As New PROJEKT_AD
        Dim cmdString As String

        On Error GoTo Err_Read_PROJEKT_AD

        ' ADRESSE is joined twice, as AD1 on PJAadnr and as AD2 on PJAadnr2. The aliases AD1sube
        ' and AD2sube keep the two ADsube columns apart in the reader. GEWERKE matches on project
        ' number, PJAgewgruppe and PJAgewerknr together.
        cmdString = "SELECT PROJEKT_AD.*, PROJEKT.PJland, " & _
                        "AD1.ADsube as AD1sube, AD2.ADsube as AD2sube, " & _
                        "WV.WVgewgruppe, WV.WVarbeiten, GEW.GEWbezeichnung " & _
                        "FROM ((((( PROJEKT_AD LEFT JOIN PROJEKT on PROJEKT_AD.PJAprojektnr = PROJEKT.PJprojektnr) " & _
                        " LEFT JOIN WVERTRAG AS WV on PROJEKT_AD.PJAwvnr = WV.WVwvnr) " & _
                        " LEFT JOIN GEWERKE AS GEW on PROJEKT_AD.PJAprojektnr = GEW.GEWprojektnr and PROJEKT_AD.PJAgewgruppe = GEW.GEWgewgruppe and PROJEKT_AD.PJAgewerknr = GEW.GEWgewerknr) " & _
                        " LEFT JOIN ADRESSE AS AD1 ON PROJEKT_AD.PJAadnr = AD1.ADadnr) " & _
                        " LEFT JOIN ADRESSE AS AD2 on PROJEKT_AD.PJAadnr2 = AD2.ADadnr) " & _
                        "WHERE PJAprojektnr = " & nPJAprojektnr & _
                        " AND PJAadnr = " & nPJAadnr & _
                        " AND PJAadnr2 = " & nPJAadnr2 & _
                        " AND PJAarbeiten = '" & SqlText(nPJAarbeiten, "'") & "'" & _
                        " AND PJAwvnr = " & nPJAwvnr & _
                        " AND PJAgewgruppe = '" & SqlText(nPJAgewgruppe, "'") & "'" & _
                        " AND PJAgewerknr = '" & SqlText(nPJAgewerknr, "'") & "'"

        Cmd = New OleDb.OleDbCommand(cmdString, gCnn)
        Rdr = Cmd.ExecuteReader

        ' Only the first row is used. HasRows decides the branch because it is True whenever the
        ' result set has any row at all.
        Rdr.Read()

        If Rdr.HasRows Then
            mPROJEKT_AD.PJAprojektnr = CheckDBNull(Rdr("PJAprojektnr"), enumObjectType.IntegerType)
            mPROJEKT_AD.PJAadnr = CheckDBNull(Rdr("PJAadnr"), enumObjectType.IntegerType)
            mPROJEKT_AD.PJAadnr2 = CheckDBNull(Rdr("PJAadnr2"), enumObjectType.IntegerType)
            mPROJEKT_AD.PJAarbeiten = CheckDBNull(Rdr("PJAarbeiten"), enumObjectType.StrType)
            mPROJEKT_AD.PJAarbeitenText = CheckDBNull(Rdr("PJAarbeitenText"), enumObjectType.StrType)
            mPROJEKT_AD.PJAkzdruck = CheckDBNull(Rdr("PJAkzdruck"), enumObjectType.BoolType)
            mPROJEKT_AD.PJAkzmail = CheckDBNull(Rdr("PJAkzmail"), enumObjectType.BoolType)
            mPROJEKT_AD.PJAkzvtl2 = CheckDBNull(Rdr("PJAkzvtl2"), enumObjectType.BoolType)
            mPROJEKT_AD.PJAkzvtl3 = CheckDBNull(Rdr("PJAkzvtl3"), enumObjectType.BoolType)
            mPROJEKT_AD.PJAkzqrc = CheckDBNull(Rdr("PJAkzqrc"), enumObjectType.BoolType)
            mPROJEKT_AD.PJAbemerkungen = CheckDBNull(Rdr("PJAbemerkungen"), enumObjectType.StrType)
            mPROJEKT_AD.PJAzusatz = CheckDBNull(Rdr("PJAzusatz"), enumObjectType.StrType)
            mPROJEKT_AD.PJAwvnr = CheckDBNull(Rdr("PJAwvnr"), enumObjectType.IntegerType)
            mPROJEKT_AD.PJAgruppe = CheckDBNull(Rdr("PJAgruppe"), enumObjectType.StrType)
            mPROJEKT_AD.PJAsort = CheckDBNull(Rdr("PJAsort"), enumObjectType.IntegerType)
            mPROJEKT_AD.PJAgewgruppe = CheckDBNull(Rdr("PJAgewgruppe"), enumObjectType.StrType)
            mPROJEKT_AD.PJAgewerknr = CheckDBNull(Rdr("PJAgewerknr"), enumObjectType.StrType)
            mPROJEKT_AD.PJAloek = CheckDBNull(Rdr("PJAloek"), enumObjectType.StrType)
            mPROJEKT_AD.PJAaeda = CheckDBNull(Rdr("PJAaeda"), enumObjectType.DateType)
            mPROJEKT_AD.PJAaeuser = CheckDBNull(Rdr("PJAaeuser"), enumObjectType.StrType)
            mPROJEKT_AD.PJAerda = CheckDBNull(Rdr("PJAerda"), enumObjectType.DateType)
            mPROJEKT_AD.PJAeruser = CheckDBNull(Rdr("PJAeruser"), enumObjectType.StrType)
            mPROJEKT_AD._PJland = CheckDBNull(Rdr("PJland"), enumObjectType.StrType)
            mPROJEKT_AD._ADsube = CheckDBNull(Rdr("AD1sube"), enumObjectType.StrType)
            mPROJEKT_AD._ADsube2 = CheckDBNull(Rdr("AD2sube"), enumObjectType.StrType)
            mPROJEKT_AD._WVgewgruppe = CheckDBNull(Rdr("WVgewgruppe"), enumObjectType.StrType)
            mPROJEKT_AD._WVarbeiten = CheckDBNull(Rdr("WVarbeiten"), enumObjectType.StrType)
            mPROJEKT_AD._GEWbezeichnung = CheckDBNull(Rdr("GEWbezeichnung"), enumObjectType.StrType)
        Else
            ' No match returns Nothing rather than an empty object, so callers must check the
            ' result before using it.
            mPROJEKT_AD = Nothing
        End If

        Rdr.Close()

        Return mPROJEKT_AD

Err_Read_PROJEKT_AD:
        ' Rdr is still Nothing when the error came before ExecuteReader returned, hence the check
        ' before closing.
        If Rdr IsNot Nothing AndAlso Not Rdr.IsClosed Then Rdr.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, _
                "Fehler in Read_PROJEKT_AD")
        Read_PROJEKT_AD = Nothing
    End Function
    ''' <summary>
    ''' Returns the first row for a project and PJAwvnr, whatever its other key values are, with
    ''' only PJland joined. If several rows match, the query has no ORDER BY, so the database
    ''' decides which one comes first. Returns Nothing on no match or on error.
    ''' </summary>
    Public Function Read_PROJEKT_AD_WV( _
                            ByVal nPJAprojektnr As Long, _
                            ByVal nPJAwvnr As Long _
                            ) As PROJEKT_AD
        Dim Cmd As OleDb.OleDbCommand
        Dim Rdr As OleDb.OleDbDataReader
        Dim mPROJEKT_AD As New PROJEKT_AD
        Dim cmdString As String

        On Error GoTo Err_Read_PROJEKT_AD_WV

        cmdString = "SELECT PROJEKT_AD.*, PROJEKT.PJland FROM PROJEKT_AD " & _
                        "LEFT JOIN PROJEKT on PROJEKT_AD.PJAprojektnr = PROJEKT.PJprojektnr " & _
                        "WHERE PJAprojektnr = " & nPJAprojektnr & _
                        " AND PJAwvnr = " & nPJAwvnr

        Cmd = New OleDb.OleDbCommand(cmdString, gCnn)
        Rdr = Cmd.ExecuteReader

        Rdr.Read()

        If Rdr.HasRows Then
            mPROJEKT_AD.PJAprojektnr = CheckDBNull(Rdr("PJAprojektnr"), enumObjectType.IntegerType)
            mPROJEKT_AD.PJAadnr = CheckDBNull(Rdr("PJAadnr"), enumObjectType.IntegerType)
            mPROJEKT_AD.PJAadnr2 = CheckDBNull(Rdr("PJAadnr2"), enumObjectType.IntegerType)
            mPROJEKT_AD.PJAarbeiten = CheckDBNull(Rdr("PJAarbeiten"), enumObjectType.StrType)
            mPROJEKT_AD.PJAarbeitenText = CheckDBNull(Rdr("PJAarbeitenText"), enumObjectType.StrType)
            mPROJEKT_AD.PJAkzdruck = CheckDBNull(Rdr("PJAkzdruck"), enumObjectType.BoolType)
            mPROJEKT_AD.PJAkzmail = CheckDBNull(Rdr("PJAkzmail"), enumObjectType.BoolType)
            mPROJEKT_AD.PJAkzvtl2 = CheckDBNull(Rdr("PJAkzvtl2"), enumObjectType.BoolType)
            mPROJEKT_AD.PJAkzvtl3 = CheckDBNull(Rdr("PJAkzvtl3"), enumObjectType.BoolType)
            mPROJEKT_AD.PJAkzqrc = CheckDBNull(Rdr("PJAkzqrc"), enumObjectType.BoolType)
            mPROJEKT_AD.PJAbemerkungen = CheckDBNull(Rdr("PJAbemerkungen"), enumObjectType.StrType)
            mPROJEKT_AD.PJAzusatz = CheckDBNull(Rdr("PJAzusatz"), enumObjectType.StrType)
            mPROJEKT_AD.PJAwvnr = CheckDBNull(Rdr("PJAwvnr"), enumObjectType.IntegerType)
            mPROJEKT_AD.PJAgruppe = CheckDBNull(Rdr("PJAgruppe"), enumObjectType.StrType)
            mPROJEKT_AD.PJAsort = CheckDBNull(Rdr("PJAsort"), enumObjectType.IntegerType)
            mPROJEKT_AD.PJAgewgruppe = CheckDBNull(Rdr("PJAgewgruppe"), enumObjectType.StrType)
            mPROJEKT_AD.PJAgewerknr = CheckDBNull(Rdr("PJAgewerknr"), enumObjectType.StrType)
            mPROJEKT_AD.PJAloek = CheckDBNull(Rdr("PJAloek"), enumObjectType.StrType)
            mPROJEKT_AD.PJAaeda = CheckDBNull(Rdr("PJAaeda"), enumObjectType.DateType)
            mPROJEKT_AD.PJAaeuser = CheckDBNull(Rdr("PJAaeuser"), enumObjectType.StrType)
            mPROJEKT_AD.PJAerda = CheckDBNull(Rdr("PJAerda"), enumObjectType.DateType)
            mPROJEKT_AD.PJAeruser = CheckDBNull(Rdr("PJAeruser"), enumObjectType.StrType)
            mPROJEKT_AD._PJland = CheckDBNull(Rdr("PJland"), enumObjectType.StrType)
        Else
            mPROJEKT_AD = Nothing
        End If

        Rdr.Close()

        Return mPROJEKT_AD

Err_Read_PROJEKT_AD_WV:
        If Rdr IsNot Nothing AndAlso Not Rdr.IsClosed Then Rdr.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, _
                "Fehler in Read_PROJEKT_AD")
        Read_PROJEKT_AD_WV = Nothing
    End Function
    ''' <summary>
    ''' Replaces each double quote with a single quote in PJAarbeiten, PJAarbeitenText,
    ''' PJAbemerkungen, PJAloek, PJAaeuser and PJAeruser; PJAzusatz, PJAgruppe, PJAgewgruppe and
    ''' PJAgewerknr keep theirs. The untyped parameter is Object, so the property calls are late
    ''' bound and change the caller's object in place. Example: PJAbemerkungen 12"x4 becomes 12'x4.
    ''' Because PJAarbeiten is a key part, its stored value differs from the text the caller passed
    ''' when that text held a double quote.
    ''' </summary>
    Private Function Replace_Az(ByVal mPROJEKT_AD) As PROJEKT_AD
        'ersetze " durch '
        mPROJEKT_AD.PJAarbeiten = Replace(mPROJEKT_AD.PJAarbeiten, Chr(34), Chr(39))
        mPROJEKT_AD.PJAarbeitenText = Replace(mPROJEKT_AD.PJAarbeitenText, Chr(34), Chr(39))
        mPROJEKT_AD.PJAbemerkungen = Replace(mPROJEKT_AD.PJAbemerkungen, Chr(34), Chr(39))
        mPROJEKT_AD.PJAloek = Replace(mPROJEKT_AD.PJAloek, Chr(34), Chr(39))
        mPROJEKT_AD.PJAaeuser = Replace(mPROJEKT_AD.PJAaeuser, Chr(34), Chr(39))
        mPROJEKT_AD.PJAeruser = Replace(mPROJEKT_AD.PJAeruser, Chr(34), Chr(39))
        Return mPROJEKT_AD
    End Function
    ''' <summary>
    ''' Example: with quote "'" the text it's becomes it''s, which SQL reads back as it's inside
    ''' single quotes. Update and the inserts pass gAZ as the quote, while key comparisons pass a
    ''' single quote.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String, ByVal quote As String) As String
        'verdoppelt das Begrenzungszeichen im Text
        Return Replace(value, quote, quote & quote)
    End Function

    ''' <summary>
    ''' PJAprojektnr, PJAadnr, PJAadnr2, PJAarbeiten, PJAwvnr, PJAgewgruppe and PJAgewerknr together
    ''' identify a row. Changing any of them on a read object moves the row on Update only if the
    ''' old values are passed as the x arguments.
    ''' </summary>
    Public Property PJAprojektnr() As Long
        Get
            Return mPJAprojektnr
        End Get
        Set(ByVal Value As Long)
            mPJAprojektnr = Value
        End Set
    End Property
    Public Property PJAadnr2() As Long
        Get
            Return mPJAadnr2
        End Get
        Set(ByVal Value As Long)
            mPJAadnr2 = Value
        End Set
    End Property
    Public Property PJAadnr() As Long
        Get
            Return mPJAadnr
        End Get
        Set(ByVal Value As Long)
            mPJAadnr = Value
        End Set
    End Property
    Public Property PJAarbeiten() As String
        Get
            Return mPJAarbeiten
        End Get
        Set(ByVal Value As String)
            mPJAarbeiten = Value
        End Set
    End Property
    Public Property PJAarbeitenText() As String
        Get
            Return mPJAarbeitenText
        End Get
        Set(ByVal Value As String)
            mPJAarbeitenText = Value
        End Set
    End Property
    ''' <summary>
    ''' The five flag properties are typed Integer over Boolean fields. A getter returns -1 for True
    ''' and 0 for False, and any nonzero value assigned becomes True; for example, setting 2 reads
    ''' back as -1.
    ''' </summary>
    Public Property PJAkzdruck() As Integer
        Get
            Return mPJAkzdruck
        End Get
        Set(ByVal Value As Integer)
            mPJAkzdruck = Value
        End Set
    End Property
    Public Property PJAkzmail() As Integer
        Get
            Return mPJAkzmail
        End Get
        Set(ByVal Value As Integer)
            mPJAkzmail = Value
        End Set
    End Property
    Public Property PJAkzvtl2() As Integer
        Get
            Return mPJAkzvtl2
        End Get
        Set(ByVal Value As Integer)
            mPJAkzvtl2 = Value
        End Set
    End Property
    Public Property PJAkzvtl3() As Integer
        Get
            Return mPJAkzvtl3
        End Get
        Set(ByVal Value As Integer)
            mPJAkzvtl3 = Value
        End Set
    End Property
    Public Property PJAkzqrc() As Integer
        Get
            Return mPJAkzqrc
        End Get
        Set(ByVal Value As Integer)
            mPJAkzqrc = Value
        End Set
    End Property
    Public Property PJAbemerkungen() As String
        Get
            Return mPJAbemerkungen
        End Get
        Set(ByVal Value As String)
            mPJAbemerkungen = Value
        End Set
    End Property
    Public Property PJAzusatz() As String
        Get
            Return mPJAzusatz
        End Get
        Set(ByVal Value As String)
            mPJAzusatz = Value
        End Set
    End Property
    ''' <summary>
    ''' A value above zero also triggers the PARKM5 rule in both inserts, which sets PJAarbeiten to
    ''' "0".
    ''' </summary>
    Public Property PJAwvnr() As Long
        Get
            Return mPJAwvnr
        End Get
        Set(ByVal Value As Long)
            mPJAwvnr = Value
        End Set
    End Property
    Public Property PJAsort() As Long
        Get
            Return mPJAsort
        End Get
        Set(ByVal Value As Long)
            mPJAsort = Value
        End Set
    End Property
    Public Property PJAgruppe() As String
        Get
            Return mPJAgruppe
        End Get
        Set(ByVal Value As String)
            mPJAgruppe = Value
        End Set
    End Property
    ''' <summary>
    ''' Only "*" survives a write; every other value is stored as a single space.
    ''' </summary>
    Public Property PJAloek() As String
        Get
            Return mPJAloek
        End Get
        Set(ByVal Value As String)
            mPJAloek = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled by the reads and passed to CheckAEDA by Update. A value a caller assigns is never
    ''' stored, because every write stores Now().
    ''' </summary>
    Public Property PJAaeda() As Date
        Get
            Return mPJAaeda
        End Get
        Set(ByVal Value As Date)
            mPJAaeda = Value
        End Set
    End Property
    Public Property PJAaeuser() As String
        Get
            Return mPJAaeuser
        End Get
        Set(ByVal Value As String)
            mPJAaeuser = Value
        End Set
    End Property
    ''' <summary>
    ''' Update writes this value back unchanged, while Insert replaces it with Now().
    ''' </summary>
    Public Property PJAerda() As Date
        Get
            Return mPJAerda
        End Get
        Set(ByVal Value As Date)
            mPJAerda = Value
        End Set
    End Property
    Public Property PJAeruser() As String
        Get
            Return mPJAeruser
        End Get
        Set(ByVal Value As String)
            mPJAeruser = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled by Read_PROJEKT_AD from AD1sube, the ADRESSE row joined on PJAadnr; never written
    ''' back.
    ''' </summary>
    Public Property _ADsube() As String
        Get
            Return m_ADsube
        End Get
        Set(ByVal Value As String)
            m_ADsube = Value
        End Set
    End Property
    ''' <summary>
    ''' Neither read in this class fills it, so it holds only what a caller sets.
    ''' </summary>
    Public Property _ADemail() As String
        Get
            Return m_ADemail
        End Get
        Set(ByVal Value As String)
            m_ADemail = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled by Read_PROJEKT_AD from AD2sube, the ADRESSE row joined on PJAadnr2.
    ''' </summary>
    Public Property _ADsube2() As String
        Get
            Return m_ADsube2
        End Get
        Set(ByVal Value As String)
            m_ADsube2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Neither read in this class fills it, so it holds only what a caller sets.
    ''' </summary>
    Public Property _ADemail2() As String
        Get
            Return m_ADemail2
        End Get
        Set(ByVal Value As String)
            m_ADemail2 = Value
        End Set
    End Property
    ''' <summary>
    ''' Neither read in this class fills it, so it holds only what a caller sets.
    ''' </summary>
    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property
    ''' <summary>
    ''' Both reads fill this from PROJEKT.PJland, joined on the project number.
    ''' </summary>
    Public Property _PJland() As String
        Get
            Return m_PJland
        End Get
        Set(ByVal Value As String)
            m_PJland = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled only by Read_PROJEKT_AD from the WVERTRAG row joined on PJAwvnr.
    ''' </summary>
    Public Property _WVgewgruppe() As String
        Get
            Return m_WVgewgruppe
        End Get
        Set(ByVal Value As String)
            m_WVgewgruppe = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled only by Read_PROJEKT_AD from the WVERTRAG row joined on PJAwvnr.
    ''' </summary>
    Public Property _WVarbeiten() As String
        Get
            Return m_WVarbeiten
        End Get
        Set(ByVal Value As String)
            m_WVarbeiten = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled only by Read_PROJEKT_AD from the GEWERKE row that matches project number,
    ''' PJAgewgruppe and PJAgewerknr.
    ''' </summary>
    Public Property _GEWbezeichnung() As String
        Get
            Return m_GEWbezeichnung
        End Get
        Set(ByVal Value As String)
            m_GEWbezeichnung = Value
        End Set
    End Property

    ''' <summary>
    ''' Key part kept as text; Update and Insert_PROJEKT_AD_WV also use it to find the stored row.
    ''' </summary>
    Public Property PJAgewgruppe() As String
        Get
            Return mPJAgewgruppe
        End Get
        Set(ByVal Value As String)
            mPJAgewgruppe = Value
        End Set
    End Property

    ''' <summary>
    ''' Key part kept as text, compared in single quotes through SqlText and part of the GEWERKE
    ''' join.
    ''' </summary>
    Public Property PJAgewerknr() As String
        Get
            Return mPJAgewerknr
        End Get
        Set(ByVal Value As String)
            mPJAgewerknr = Value
        End Set
    End Property

End Class
