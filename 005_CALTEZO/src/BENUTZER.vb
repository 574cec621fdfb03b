Option Explicit On
Imports System.Data.OleDb
Imports GCON


''' <summary>
''' Holds one row of the BENUTZER table and also carries the code that reads and writes such rows.
''' The instance methods act on the BENUTZER passed to them, not on Me, so a caller creates a
''' throwaway instance to call them, as Update_BENUTZER does with tmpBENUTZER. Every command goes
''' over the shared connection gCnn, except for the Read_BENUTZER overload that takes its own
''' connection. Writes run through OleCommand, and its Boolean result decides whether a method goes
''' on. The methods also read the module-level values gWinUser, gUSR and gProjektSicherheit.
''' </summary>
Public Class BENUTZER

    ''' <summary>
    ''' Key of the row. Every UPDATE, DELETE and SELECT here filters on this value, and
    ''' Update_BENUTZER also binds it to its first SET parameter.
    ''' </summary>
    Private mUSRbenutzer As String
    Private mUSRname As String
    ''' <summary>
    ''' Stored and written exactly as given, apart from Replace_Az turning double quotes into single
    ''' quotes before an insert or a full update.
    ''' </summary>
    Private mUSRpassword As String
    Private mUSRbersystem As String
    Private mUSRberbenutzer As String
    Private mUSRberbasis As String
    Private mUSRberadresse As String
    Private mUSRbercrm As String
    Private mUSRberkvertrag As String
    Private mUSRberar As String
    Private mUSRberprojekt As String
    Private mUSRberwvertrag As String
    Private mUSRberer As String
    Private mUSRbermaengel As String
    Private mUSRbermietverwaltung As String
    Private mUSRberelba As String
    Private mUSRberERctl As String
    Private mUSRberERfrei As String
    ''' <summary>
    ''' Kept as Boolean but exposed through an Integer property, so a read gives 0 or -1. For
    ''' example, setting USRwvoutlook = 5 stores True, and the next read returns -1.
    ''' </summary>
    Private mUSRwvoutlook As Boolean
    Private mUSRchdr1 As String
    Private mUSRchdr2 As String
    Private mUSRcgridh1 As String
    Private mUSRcgridh2 As String
    Private mUSRcgridr As String
    Private mUSRcbot1 As String
    Private mUSRcbot2 As String
    Private mUSRctab1 As String
    Private mUSRctab2 As String
    Private mUSRctaba1 As String
    Private mUSRctaba2 As String
    Private mUSRctabc1 As String
    Private mUSRctabc2 As String
    Private mUSRdrucker As String
    Private mUSRmailsig As String
    ''' <summary>
    ''' Written as text through CStr in the insert, the full update and the login update. It is read
    ''' back with CheckDBNull as LongType.
    ''' </summary>
    Private mUSRprojektnr As Long
    Private mUSRkurzz As String
    Private mUSRinfo As String
    Private mUSRcontactFolder As String
    Private mUSRcontactSelect As String
    Private mUSRlogindata As String
    ''' <summary>
    ''' Same Boolean-behind-Integer pattern as mUSRwvoutlook: any nonzero value set through
    ''' USRinaktiv reads back as -1.
    ''' </summary>
    Private mUSRinaktiv As Boolean
    ''' <summary>
    ''' Read_BENUTZER fills this value, but only Update_BENUTZER_reset writes it. Neither
    ''' Insert_BENUTZER nor Update_BENUTZER lists this column.
    ''' </summary>
    Private mUSRreset As String
    Private mUSRlickey As String
    Private mUSRlickey2 As String
    Private mUSRtapiline As String
    Private mUSRland As String
    Private mUSRpdf As String
    Private mUSRwvctl As String
    Private mUSRmailsubject As String
    Private mUSRkategorie As String
    Private mUSRdokklasse As String
    Private mUSRbereich As String
    Private mUSRvertraulich As String
    Private mUSRvtlselect As String
    Private mUSRunterschrift As String
    Private mUSRemail As String
    Private mUSRstyle As String
    Private mUSRabteilung As String
    ''' <summary>
    ''' After Insert_BENUTZER or Update_BENUTZER has run, this holds either "*" or a single space,
    ''' because both methods reduce any other value to " " before writing.
    ''' </summary>
    Private mUSRloek As String
    Private mUSReruser As String
    ''' <summary>
    ''' Creation time of the row. Insert_BENUTZER stamps it with Now, and Update_BENUTZER writes the
    ''' caller's value back unchanged.
    ''' </summary>
    Private mUSRerda As Date
    Private mUSRaeuser As String
    ''' <summary>
    ''' Last change time of the row. Update_BENUTZER compares the stored value with the caller's
    ''' copy before writing, and then sets a new one.
    ''' </summary>
    Private mUSRaeda As Date
    Private mUSRbersperreVK As String
    Private mUSRbersperrePR As String
    Private mUSRberdb1 As String
    Private mUSRberreport As String
    Private mUSRbererbuch As String
    Private mUSRbereichStd As String
    Private mUSRberportal As String
    ''' <summary>
    ''' Set only by Update_BENUTZER_login and filled by Read_BENUTZER. Insert_BENUTZER and
    ''' Update_BENUTZER leave the column alone.
    ''' </summary>
    Private mUSRlastlogin As Date


    ''' <summary>
    ''' Removes the user row first and then its rows in BENUTZER_OPT, and returns True only if both
    ''' commands succeed. If the first delete fails, the function ends and returns False, and
    ''' BENUTZER_OPT is not touched. If the second fails, the BENUTZER row is already gone when
    ''' False comes back.
    ''' </summary>
    Public Function Delete_BENUTZER(ByVal mBENUTZER As BENUTZER) As Boolean
        'On Error GoTo L0
        Dim CMD As OleDbCommand
        Dim strQRY As String

        ' The '?' placeholder is positional under OleDb, so the name given to AddWithValue is only
        ' a label. The If() fallback turns a Nothing key into "", so such a call targets rows
        ' whose key is the empty string.
        strQRY = "DELETE FROM BENUTZER WHERE USRbenutzer = ?"
        CMD = New OleDbCommand(strQRY, gCnn)
        CMD.Parameters.AddWithValue("@USRbenutzer", If(mBENUTZER.USRbenutzer, ""))

        ' On failure, Exit Function leaves the return value at its default of False.
        ' Delete_BENUTZER is set to True only further down.
        If OleCommand(CMD, "BENUTZER") = False Then
            Exit Function
        End If

        ' BENUTZER_OPT is matched on its own key column USObenutzer, which is bound to the same
        ' USRbenutzer value as the first delete.
        strQRY = "DELETE FROM BENUTZER_OPT WHERE USObenutzer = ?"
        CMD = New OleDbCommand(strQRY, gCnn)
        CMD.Parameters.AddWithValue("@USObenutzer", If(mBENUTZER.USRbenutzer, ""))

        If OleCommand(CMD, "BENUTZER_OPT") = False Then
            Exit Function
        End If

        ' Reached only when both deletes have reported success through OleCommand.
        Delete_BENUTZER = True
        Exit Function
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_BENUTZER")
        Delete_BENUTZER = False
    End Function

    ''' <summary>
    ''' Writes every editable column of an existing row from mBENUTZER, but first checks that the
    ''' stored row still carries the change timestamp the caller holds. It returns True on success.
    ''' It returns False when the row cannot be read, when CheckAEDA rejects the timestamps, or when
    ''' OleCommand fails.
    ''' </summary>
    Public Function Update_BENUTZER(ByVal mBENUTZER As BENUTZER) As Boolean
        Dim strQRY As String
        Dim CMD As OleDbCommand
        Dim tmpBENUTZER As New BENUTZER
        'On Error GoTo L0

        tmpBENUTZER = tmpBENUTZER.Read_BENUTZER(mBENUTZER.USRbenutzer, True)
        ' The row is read just above with nForce = True, so the gUSR shortcut in Read_BENUTZER is
        ' skipped and the stored timestamp comes from the database. A missing row, or a read that
        ' failed and showed its message, yields Nothing and ends the function with False. The
        ' private field mUSRaeda of the fresh copy is passed to CheckAEDA together with the
        ' caller's USRaeda, and a False result from CheckAEDA also stops the update.
        If tmpBENUTZER Is Nothing OrElse CheckAEDA(tmpBENUTZER.mUSRaeda, mBENUTZER.USRaeda) = False Then Exit Function


        ' Reduces the delete marker to two states. "*" is kept, and anything else, including
        ' Nothing (which VB compares as ""), becomes a single space. This step runs before
        ' Replace_Az, so that method sees the marker in its final form.
        If mBENUTZER.USRloek <> "*" Then mBENUTZER.USRloek = " "

        ' mBENUTZER is a reference, so Replace_Az changes the caller's own object. After this call
        ' the caller's properties already hold single quotes where they held double quotes.
        Call Replace_Az(mBENUTZER)

        ' The placeholders are bound purely by position. The SET list ends with the audit columns,
        ' and the final '?' belongs to the WHERE clause. A column added here needs its
        ' AddWithValue at the same position below.
        strQRY = "UPDATE BENUTZER set " _
            & "USRbenutzer = ?" _
            & ", USRname = ?" _
            & ", USRpassword = ?" _
            & ", USRbersystem = ?" _
            & ", USRberbenutzer = ?" _
            & ", USRberbasis = ?" _
            & ", USRberadresse = ?" _
            & ", USRbercrm = ?" _
            & ", USRberkvertrag = ?" _
            & ", USRberar = ?" _
            & ", USRberprojekt = ?" _
            & ", USRberwvertrag = ?" _
            & ", USRberer = ?" _
            & ", USRbermaengel = ?" _
            & ", USRbermietverwaltung = ?" _
            & ", USRberelba = ?" _
            & ", USRberERctl = ?" _
            & ", USRberERfrei = ?" _
            & ", USRbersperreVK = ?" _
            & ", USRbersperrePR = ?" _
            & ", USRberdb1 = ?" _
            & ", USRberreport = ?" _
            & ", USRbererbuch = ?" _
            & ", USRberportal = ?" _
            & ", USRwvoutlook = ?" _
            & ", USRchdr1 = ?" _
            & ", USRchdr2 = ?" _
            & ", USRcgridh1 = ?" _
            & ", USRcgridh2 = ?" _
            & ", USRcgridr = ?" _
            & ", USRcbot1 = ?" _
            & ", USRcbot2 = ?" _
            & ", USRctab1 = ?" _
            & ", USRctab2 = ?" _
            & ", USRctaba1 = ?" _
            & ", USRctaba2 = ?" _
            & ", USRctabc1 = ?" _
            & ", USRctabc2 = ?" _
            & ", USRdrucker = ?" _
            & ", USRmailsig = ?" _
            & ", USRprojektnr = ?" _
            & ", USRkurzz = ?" _
            & ", USRinfo = ?" _
            & ", USRcontactfolder = ?" _
            & ", USRcontactSelect = ?" _
            & ", USRlogindata = ?" _
            & ", USRinaktiv = ?" _
            & ", USRlickey = ?" _
            & ", USRlickey2 = ?" _
            & ", USRtapiline = ?" _
            & ", USRland = ?" _
            & ", USRpdf = ?" _
            & ", USRwvctl = ?" _
            & ", USRmailsubject = ?" _
            & ", USRkategorie = ?" _
            & ", USRdokklasse = ?" _
            & ", USRbereich  = ?" _
            & ", USRbereichStd  = ?" _
            & ", USRvertraulich = ?" _
            & ", USRvtlselect = ?" _
            & ", USRunterschrift = ?" _
            & ", USRemail = ?" _
            & ", USRstyle = ?" _
            & ", USRabteilung = ?" _
            & ", USRloek = ?" _
            & ", USReruser = ?" _
            & ", USRerda = ?" _
            & ", USRaeuser = ?" _
            & ", USRaeda = ?" _
            & "  WHERE USRbenutzer = ?"

        ' These parameters must follow the exact order of the SET list above. A parameter in the
        ' wrong place would write its value into the neighbouring column and would give no error
        ' when the types are compatible.
        CMD = New OleDbCommand(strQRY, gCnn)
        ' First SET parameter. It takes the same value as the WHERE parameter at the end, so the
        ' row always keeps its key through this method.
        CMD.Parameters.AddWithValue("@USRbenutzerNeu", If(mBENUTZER.USRbenutzer, ""))
        CMD.Parameters.AddWithValue("@USRname", If(mBENUTZER.USRname, ""))
        CMD.Parameters.AddWithValue("@USRpassword", If(mBENUTZER.USRpassword, ""))
        CMD.Parameters.AddWithValue("@USRbersystem", If(mBENUTZER.USRbersystem, ""))
        CMD.Parameters.AddWithValue("@USRberbenutzer", If(mBENUTZER.USRberbenutzer, ""))
        CMD.Parameters.AddWithValue("@USRberbasis", If(mBENUTZER.USRberbasis, ""))
        CMD.Parameters.AddWithValue("@USRberadresse", If(mBENUTZER.USRberadresse, ""))
        CMD.Parameters.AddWithValue("@USRbercrm", If(mBENUTZER.USRbercrm, ""))
        CMD.Parameters.AddWithValue("@USRberkvertrag", If(mBENUTZER.USRberkvertrag, ""))
        CMD.Parameters.AddWithValue("@USRberar", If(mBENUTZER.USRberar, ""))
        CMD.Parameters.AddWithValue("@USRberprojekt", If(mBENUTZER.USRberprojekt, ""))
        CMD.Parameters.AddWithValue("@USRberwvertrag", If(mBENUTZER.USRberwvertrag, ""))
        CMD.Parameters.AddWithValue("@USRberer", If(mBENUTZER.USRberer, ""))
        CMD.Parameters.AddWithValue("@USRbermaengel", If(mBENUTZER.USRbermaengel, ""))
        CMD.Parameters.AddWithValue("@USRbermietverwaltung", If(mBENUTZER.USRbermietverwaltung, ""))
        CMD.Parameters.AddWithValue("@USRberelba", If(mBENUTZER.USRberelba, ""))
        CMD.Parameters.AddWithValue("@USRberERctl", If(mBENUTZER.USRberERctl, ""))
        CMD.Parameters.AddWithValue("@USRberERfrei", If(mBENUTZER.USRberERfrei, ""))
        CMD.Parameters.AddWithValue("@USRbersperreVK", If(mBENUTZER.USRbersperreVK, ""))
        CMD.Parameters.AddWithValue("@USRbersperrePR", If(mBENUTZER.USRbersperrePR, ""))
        CMD.Parameters.AddWithValue("@USRberdb1", If(mBENUTZER.USRberdb1, ""))
        CMD.Parameters.AddWithValue("@USRberreport", If(mBENUTZER.USRberreport, ""))
        CMD.Parameters.AddWithValue("@USRbererbuch", If(mBENUTZER.USRbererbuch, ""))
        CMD.Parameters.AddWithValue("@USRberportal", If(mBENUTZER.USRberportal, ""))
        ' Passed as the Integer from the property, so the provider receives 0 or -1.
        CMD.Parameters.AddWithValue("@USRwvoutlook", mBENUTZER.USRwvoutlook)
        CMD.Parameters.AddWithValue("@USRchdr1", If(mBENUTZER.USRchdr1, ""))
        CMD.Parameters.AddWithValue("@USRchdr2", If(mBENUTZER.USRchdr2, ""))
        CMD.Parameters.AddWithValue("@USRcgridh1", If(mBENUTZER.USRcgridh1, ""))
        CMD.Parameters.AddWithValue("@USRcgridh2", If(mBENUTZER.USRcgridh2, ""))
        CMD.Parameters.AddWithValue("@USRcgridr", If(mBENUTZER.USRcgridr, ""))
        CMD.Parameters.AddWithValue("@USRcbot1", If(mBENUTZER.USRcbot1, ""))
        CMD.Parameters.AddWithValue("@USRcbot2", If(mBENUTZER.USRcbot2, ""))
        CMD.Parameters.AddWithValue("@USRctab1", If(mBENUTZER.USRctab1, ""))
        CMD.Parameters.AddWithValue("@USRctab2", If(mBENUTZER.USRctab2, ""))
        CMD.Parameters.AddWithValue("@USRctaba1", If(mBENUTZER.USRctaba1, ""))
        CMD.Parameters.AddWithValue("@USRctaba2", If(mBENUTZER.USRctaba2, ""))
        CMD.Parameters.AddWithValue("@USRctabc1", If(mBENUTZER.USRctabc1, ""))
        CMD.Parameters.AddWithValue("@USRctabc2", If(mBENUTZER.USRctabc2, ""))
        CMD.Parameters.AddWithValue("@USRdrucker", If(mBENUTZER.USRdrucker, ""))
        CMD.Parameters.AddWithValue("@USRmailsig", If(mBENUTZER.USRmailsig, ""))
        ' Sent as text, for example 1234 becomes "1234". The provider converts it back to the
        ' column's type.
        CMD.Parameters.AddWithValue("@USRprojektnr", CStr(mBENUTZER.USRprojektnr))
        CMD.Parameters.AddWithValue("@USRkurzz", If(mBENUTZER.USRkurzz, ""))
        CMD.Parameters.AddWithValue("@USRinfo", If(mBENUTZER.USRinfo, ""))
        CMD.Parameters.AddWithValue("@USRcontactfolder", If(mBENUTZER.USRcontactFolder, ""))
        CMD.Parameters.AddWithValue("@USRcontactSelect", If(mBENUTZER.USRcontactSelect, ""))
        CMD.Parameters.AddWithValue("@USRlogindata", If(mBENUTZER.USRlogindata, ""))
        ' Like USRwvoutlook, this goes out as 0 or -1.
        CMD.Parameters.AddWithValue("@USRinaktiv", mBENUTZER.USRinaktiv)
        CMD.Parameters.AddWithValue("@USRlickey", If(mBENUTZER.USRlickey, ""))
        CMD.Parameters.AddWithValue("@USRlickey2", If(mBENUTZER.USRlickey2, ""))
        CMD.Parameters.AddWithValue("@USRtapiline", If(mBENUTZER.USRtapiline, ""))
        CMD.Parameters.AddWithValue("@USRland", If(mBENUTZER.USRland, ""))
        CMD.Parameters.AddWithValue("@USRpdf", If(mBENUTZER.USRpdf, ""))
        CMD.Parameters.AddWithValue("@USRwvctl", If(mBENUTZER.USRwvctl, ""))
        CMD.Parameters.AddWithValue("@USRmailsubject", If(mBENUTZER.USRmailsubject, ""))
        CMD.Parameters.AddWithValue("@USRkategorie", If(mBENUTZER.USRkategorie, ""))
        CMD.Parameters.AddWithValue("@USRdokklasse", If(mBENUTZER.USRdokklasse, ""))
        CMD.Parameters.AddWithValue("@USRbereich", If(mBENUTZER.USRbereich, ""))
        CMD.Parameters.AddWithValue("@USRbereichStd", If(mBENUTZER.USRbereichStd, ""))
        CMD.Parameters.AddWithValue("@USRvertraulich", If(mBENUTZER.USRvertraulich, ""))
        CMD.Parameters.AddWithValue("@USRvtlselect", If(mBENUTZER.USRvtlselect, ""))
        CMD.Parameters.AddWithValue("@USRunterschrift", If(mBENUTZER.USRunterschrift, ""))
        CMD.Parameters.AddWithValue("@USRemail", If(mBENUTZER.USRemail, ""))
        CMD.Parameters.AddWithValue("@USRstyle", If(mBENUTZER.USRstyle, ""))
        CMD.Parameters.AddWithValue("@USRabteilung", If(mBENUTZER.USRabteilung, ""))
        CMD.Parameters.AddWithValue("@USRloek", If(mBENUTZER.USRloek, ""))
        CMD.Parameters.AddWithValue("@USReruser", If(mBENUTZER.USReruser, ""))
        ' The creation time is taken from the caller's object and turned into text with the
        ' current culture's date format, so the provider must be able to parse that format. A row
        ' read through Read_BENUTZER carries its stored value here.
        CMD.Parameters.AddWithValue("@USRerda", CStr(mBENUTZER.USRerda))
        ' The change user always comes from gWinUser. Whatever mBENUTZER.USRaeuser holds is
        ' ignored.
        CMD.Parameters.AddWithValue("@USRaeuser", If(gWinUser, ""))
        ' A new change timestamp is written. The caller's object is not given this value and keeps
        ' the USRaeda it was read with.
        CMD.Parameters.AddWithValue("@USRaeda", CStr(Now()))
        ' Last parameter, bound to the WHERE clause. It is the key that decides which row changes.
        CMD.Parameters.AddWithValue("@USRbenutzer", If(mBENUTZER.USRbenutzer, ""))

        ' If the command fails, the function ends and returns False, and none of the parameters
        ' are kept.
        If OleCommand(CMD, "BENUTZER") = False Then
            Exit Function
        End If

        Update_BENUTZER = True
        Exit Function
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update BENUTZER")
        Update_BENUTZER = False
    End Function

    ''' <summary>
    ''' Narrow update used to record a login. It writes only USRlogindata, USRprojektnr and
    ''' USRlastlogin. There is no timestamp check, no quote replacement and no change stamp, so
    ''' USRaeda and USRaeuser stay as they were.
    ''' </summary>
    Public Function Update_BENUTZER_login(ByVal mBENUTZER As BENUTZER) As Boolean
        Dim strQRY As String
        Dim CMD As OleDbCommand
        Dim tmpBENUTZER As New BENUTZER
        'On Error GoTo L0

        strQRY = "UPDATE BENUTZER set " _
            & "  USRlogindata = ?" _
            & ", USRprojektnr = ?" _
            & ", USRlastlogin = ?" _
            & " WHERE USRbenutzer = ?"

        CMD = New OleDbCommand(strQRY, gCnn)
        CMD.Parameters.AddWithValue("@USRlogindata", If(mBENUTZER.USRlogindata, ""))
        CMD.Parameters.AddWithValue("@USRprojektnr", CStr(mBENUTZER.USRprojektnr))
        ' A USRlastlogin that was never set is the default Date value, 01/01/0001. CStr formats
        ' that value like any other date.
        CMD.Parameters.AddWithValue("@USRlastlogin", CStr(mBENUTZER.USRlastlogin))
        ' The key in the WHERE clause. If no row matches, the UPDATE changes nothing, and the
        ' result still depends only on what OleCommand reports.
        CMD.Parameters.AddWithValue("@USRbenutzer", If(mBENUTZER.USRbenutzer, ""))

        If OleCommand(CMD, "BENUTZER") = False Then
            Exit Function
        End If

        Update_BENUTZER_login = True
        Exit Function
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update BENUTZER_login")
        Update_BENUTZER_login = False
    End Function

    ''' <summary>
    ''' Writes only USRreset for the given key. It does no timestamp check and no quote replacement,
    ''' and Nothing is sent as "".
    ''' </summary>
    Public Function Update_BENUTZER_reset(ByVal mBENUTZER As BENUTZER) As Boolean
        Dim strQRY As String
        Dim CMD As OleDbCommand
        Dim tmpBENUTZER As New BENUTZER
        'On Error GoTo L0

        strQRY = "UPDATE BENUTZER set USRreset = ? WHERE USRbenutzer = ?"

        CMD = New OleDbCommand(strQRY, gCnn)
        CMD.Parameters.AddWithValue("@USRreset", If(mBENUTZER.USRreset, ""))
        CMD.Parameters.AddWithValue("@USRbenutzer", If(mBENUTZER.USRbenutzer, ""))

        If OleCommand(CMD, "BENUTZER") = False Then
            Exit Function
        End If

        Update_BENUTZER_reset = True
        Exit Function
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update BENUTZER_reset")
        Update_BENUTZER_reset = False
    End Function

    ''' <summary>
    ''' Inserts a new user row from mBENUTZER. If gProjektSicherheit is "1", it then also inserts a
    ''' PROJEKT_USR row for that user. It returns True only when every insert it attempts succeeds.
    ''' </summary>
    Public Function Insert_BENUTZER(ByVal mBENUTZER As BENUTZER) As Boolean
        Dim CMD As OleDbCommand
        Dim strQRY As String
        'On Error GoTo L0

        If mBENUTZER.USRloek <> "*" Then mBENUTZER.USRloek = " "

        ' Runs on the caller's object, so the quote replacement is visible to the caller after
        ' Insert_BENUTZER returns.
        Call Replace_Az(mBENUTZER)

        ' The column order here differs from Update_BENUTZER's SET list. For example, the
        ' USRbersperreVK group comes after USRunterschrift. The AddWithValue calls below follow
        ' this INSERT order, so the two methods cannot share one parameter list.
        strQRY = "INSERT INTO BENUTZER (USRbenutzer, USRname, " _
            & "USRpassword, USRbersystem, USRberbenutzer, USRberbasis, USRberadresse, " _
            & "USRbercrm, USRberkvertrag, USRberar, USRberprojekt, " _
            & "USRberwvertrag, USRberer, USRbermaengel,USRbermietverwaltung, USRberelba, USRberERctl, USRberERfrei, " _
            & "USRwvoutlook, " _
            & "USRchdr1, USRchdr2, USRcgridh1, USRcgridh2, USRcgridr, " _
            & "USRcbot1, USRcbot2, USRctab1, USRctab2, USRctaba1, USRctaba2, " _
            & "USRctabc1, USRctabc2, USRDrucker, USRmailsig, USRprojektnr, " _
            & "USRkurzz, USRinfo, USRcontactfolder, USRcontactSelect, USRlogindata, USRinaktiv, " _
            & "USRlickey, USRlickey2, USRtapiline, USRland, USRpdf, USRwvctl, " _
            & "USRmailsubject, " _
            & "USRkategorie, USRdokklasse, USRbereich, USRbereichStd, USRvertraulich, USRvtlselect, USRunterschrift, " _
            & "USRbersperreVK, USRbersperrePR, USRberdb1, USRberreport, USRbererbuch, USRberportal, USRemail, " _
            & "USRstyle, USRabteilung, USRloek, " _
            & "USReruser, USRerda, USRaeuser, USRaeda) " _
            & "VALUES (?, ?, " _
            & "?, ?, ?, ?, ?, " _
            & "?, ?, ?, ?, " _
            & "?, ?, ?, ?, ?, ?, ?, " _
            & "?, " _
            & "?, ?, ?, ?, ?, " _
            & "?, ?, ?, ?, ?, ?, " _
            & "?, ?, ?, ?, ?, " _
            & "?, ?, ?, ?, ?, ?, " _
            & "?, ?, ?, ?, ?, ?, " _
            & "?, " _
            & "?, ?, ?, ?, ?, ?, ?, " _
            & "?, ?, ?, ?, ?, ?, ?, " _
            & "?, ?, ?, " _
            & "?, ?, ?, ?)"

        ' Bound by position against the column list above. Each AddWithValue must stay in step
        ' with its column, and the number of '?' markers must equal the number of columns.
        CMD = New OleDbCommand(strQRY, gCnn)
        CMD.Parameters.AddWithValue("@USRbenutzer", If(mBENUTZER.USRbenutzer, ""))
        CMD.Parameters.AddWithValue("@USRname", If(mBENUTZER.USRname, ""))
        CMD.Parameters.AddWithValue("@USRpassword", If(mBENUTZER.USRpassword, ""))
        CMD.Parameters.AddWithValue("@USRbersystem", If(mBENUTZER.USRbersystem, ""))
        CMD.Parameters.AddWithValue("@USRberbenutzer", If(mBENUTZER.USRberbenutzer, ""))
        CMD.Parameters.AddWithValue("@USRberbasis", If(mBENUTZER.USRberbasis, ""))
        CMD.Parameters.AddWithValue("@USRberadresse", If(mBENUTZER.USRberadresse, ""))
        CMD.Parameters.AddWithValue("@USRbercrm", If(mBENUTZER.USRbercrm, ""))
        CMD.Parameters.AddWithValue("@USRberkvertrag", If(mBENUTZER.USRberkvertrag, ""))
        CMD.Parameters.AddWithValue("@USRberar", If(mBENUTZER.USRberar, ""))
        CMD.Parameters.AddWithValue("@USRberprojekt", If(mBENUTZER.USRberprojekt, ""))
        CMD.Parameters.AddWithValue("@USRberwvertrag", If(mBENUTZER.USRberwvertrag, ""))
        CMD.Parameters.AddWithValue("@USRberer", If(mBENUTZER.USRberer, ""))
        CMD.Parameters.AddWithValue("@USRbermaengel", If(mBENUTZER.USRbermaengel, ""))
        CMD.Parameters.AddWithValue("@USRbermietverwaltung", If(mBENUTZER.USRbermietverwaltung, ""))
        CMD.Parameters.AddWithValue("@USRberelba", If(mBENUTZER.USRberelba, ""))
        CMD.Parameters.AddWithValue("@USRberERctl", If(mBENUTZER.USRberERctl, ""))
        CMD.Parameters.AddWithValue("@USRberERfrei", If(mBENUTZER.USRberERfrei, ""))
        ' Goes out as the Integer 0 or -1, the same as in the update.
        CMD.Parameters.AddWithValue("@USRwvoutlook", mBENUTZER.USRwvoutlook)
        CMD.Parameters.AddWithValue("@USRchdr1", If(mBENUTZER.USRchdr1, ""))
        CMD.Parameters.AddWithValue("@USRchdr2", If(mBENUTZER.USRchdr2, ""))
        CMD.Parameters.AddWithValue("@USRcgridh1", If(mBENUTZER.USRcgridh1, ""))
        CMD.Parameters.AddWithValue("@USRcgridh2", If(mBENUTZER.USRcgridh2, ""))
        CMD.Parameters.AddWithValue("@USRcgridr", If(mBENUTZER.USRcgridr, ""))
        CMD.Parameters.AddWithValue("@USRcbot1", If(mBENUTZER.USRcbot1, ""))
        CMD.Parameters.AddWithValue("@USRcbot2", If(mBENUTZER.USRcbot2, ""))
        CMD.Parameters.AddWithValue("@USRctab1", If(mBENUTZER.USRctab1, ""))
        CMD.Parameters.AddWithValue("@USRctab2", If(mBENUTZER.USRctab2, ""))
        CMD.Parameters.AddWithValue("@USRctaba1", If(mBENUTZER.USRctaba1, ""))
        CMD.Parameters.AddWithValue("@USRctaba2", If(mBENUTZER.USRctaba2, ""))
        CMD.Parameters.AddWithValue("@USRctabc1", If(mBENUTZER.USRctabc1, ""))
        CMD.Parameters.AddWithValue("@USRctabc2", If(mBENUTZER.USRctabc2, ""))
        CMD.Parameters.AddWithValue("@USRdrucker", If(mBENUTZER.USRdrucker, ""))
        CMD.Parameters.AddWithValue("@USRmailsig", If(mBENUTZER.USRmailsig, ""))
        CMD.Parameters.AddWithValue("@USRprojektnr", CStr(mBENUTZER.USRprojektnr))
        CMD.Parameters.AddWithValue("@USRkurzz", If(mBENUTZER.USRkurzz, ""))
        CMD.Parameters.AddWithValue("@USRinfo", If(mBENUTZER.USRinfo, ""))
        CMD.Parameters.AddWithValue("@USRcontactfolder", If(mBENUTZER.USRcontactFolder, ""))
        CMD.Parameters.AddWithValue("@USRcontactSelect", If(mBENUTZER.USRcontactSelect, ""))
        CMD.Parameters.AddWithValue("@USRlogindata", If(mBENUTZER.USRlogindata, ""))
        CMD.Parameters.AddWithValue("@USRinaktiv", mBENUTZER.USRinaktiv)
        CMD.Parameters.AddWithValue("@USRlickey", If(mBENUTZER.USRlickey, ""))
        CMD.Parameters.AddWithValue("@USRlickey2", If(mBENUTZER.USRlickey2, ""))
        CMD.Parameters.AddWithValue("@USRtapiline", If(mBENUTZER.USRtapiline, ""))
        CMD.Parameters.AddWithValue("@USRland", If(mBENUTZER.USRland, ""))
        CMD.Parameters.AddWithValue("@USRpdf", If(mBENUTZER.USRpdf, ""))
        CMD.Parameters.AddWithValue("@USRwvctl", If(mBENUTZER.USRwvctl, ""))
        CMD.Parameters.AddWithValue("@USRmailsubject", If(mBENUTZER.USRmailsubject, ""))
        CMD.Parameters.AddWithValue("@USRkategorie", If(mBENUTZER.USRkategorie, ""))
        CMD.Parameters.AddWithValue("@USRdokklasse", If(mBENUTZER.USRdokklasse, ""))
        CMD.Parameters.AddWithValue("@USRbereich", If(mBENUTZER.USRbereich, ""))
        CMD.Parameters.AddWithValue("@USRbereichStd", If(mBENUTZER.USRbereichStd, ""))
        CMD.Parameters.AddWithValue("@USRvertraulich", If(mBENUTZER.USRvertraulich, ""))
        CMD.Parameters.AddWithValue("@USRvtlselect", If(mBENUTZER.USRvtlselect, ""))
        CMD.Parameters.AddWithValue("@USRunterschrift", If(mBENUTZER.USRunterschrift, ""))
        CMD.Parameters.AddWithValue("@USRbersperreVK", If(mBENUTZER.USRbersperreVK, ""))
        CMD.Parameters.AddWithValue("@USRbersperrePR", If(mBENUTZER.USRbersperrePR, ""))
        CMD.Parameters.AddWithValue("@USRberdb1", If(mBENUTZER.USRberdb1, ""))
        CMD.Parameters.AddWithValue("@USRberreport", If(mBENUTZER.USRberreport, ""))
        CMD.Parameters.AddWithValue("@USRbererbuch", If(mBENUTZER.USRbererbuch, ""))
        CMD.Parameters.AddWithValue("@USRberportal", If(mBENUTZER.USRberportal, ""))
        CMD.Parameters.AddWithValue("@USRemail", If(mBENUTZER.USRemail, ""))
        CMD.Parameters.AddWithValue("@USRstyle", If(mBENUTZER.USRstyle, ""))
        CMD.Parameters.AddWithValue("@USRabteilung", If(mBENUTZER.USRabteilung, ""))
        CMD.Parameters.AddWithValue("@USRloek", If(mBENUTZER.USRloek, ""))
        ' All four audit values come from gWinUser and Now. Whatever USReruser, USRerda, USRaeuser
        ' and USRaeda the caller set is not written.
        CMD.Parameters.AddWithValue("@USReruser", If(gWinUser, ""))
        ' Both timestamps are formatted with CStr, so the new row starts with the same creation
        ' and change time in the current culture's date format.
        CMD.Parameters.AddWithValue("@USRerda", CStr(Now()))
        CMD.Parameters.AddWithValue("@USRaeuser", If(gWinUser, ""))
        CMD.Parameters.AddWithValue("@USRaeda", CStr(Now()))

        ' If the main insert fails, the function returns False before any PROJEKT_USR row is
        ' attempted.
        If OleCommand(CMD, "BENUTZER") = False Then
            Exit Function
        End If

        ' Only the exact string "1" turns on this second insert. Any other value, including "",
        ' skips it.
        If gProjektSicherheit = "1" Then

            ' The project number 0 and the permission '*' are literals in the SQL, so only the
            ' user key is bound as a parameter.
            strQRY = "INSERT INTO PROJEKT_USR (PJUbenutzer, PJUprojektnr, PJUberechtigung) " _
                        & "VALUES(?,0,'*')"
            CMD = New OleDbCommand(strQRY, gCnn)
            CMD.Parameters.AddWithValue("@PJUbenutzer", If(mBENUTZER.USRbenutzer, ""))

            ' This insert runs only after the BENUTZER row has been written, so a False result
            ' here comes back with that row already in the table.
            If OleCommand(CMD, "PROJEKT_USR") = False Then
                Exit Function
            End If
        End If

        ' Reached only when the user insert, and the project insert where it was required, both
        ' succeeded.
        Insert_BENUTZER = True
        Exit Function
L0:
        If DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert BENUTZER")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert BENUTZER")
        End If
        Insert_BENUTZER = False
    End Function

    ''' <summary>
    ''' Returns a populated BENUTZER for the key, or Nothing when no row matches or an exception
    ''' occurs. The caller can tell these two cases apart only because an exception also shows a
    ''' message box. Without nForce, a request for the current Windows user is served from gUSR
    ''' instead of the database.
    ''' </summary>
    Public Function Read_BENUTZER(ByVal nUSRbenutzer As String, Optional nForce As Boolean = False) As BENUTZER
        ' Shortcut: when the key is gWinUser, gUSR holds that same user, and nForce is False, the
        ' cached gUSR instance itself is returned. Any change the caller makes to the result then
        ' also changes gUSR.
        If nUSRbenutzer = gWinUser And gUSR.mUSRbenutzer = gWinUser And nForce = False Then
            Read_BENUTZER = gUSR
            Exit Function
        End If
        Dim CMD As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strQRY As String
        ' Starts as a new, empty instance. It is filled from the first row, or replaced by Nothing
        ' when there is no row.
        Dim tmp As New BENUTZER
        Try

            strQRY = "SELECT * FROM BENUTZER WHERE USRbenutzer = ?"

            CMD = New OleDbCommand(strQRY, gCnn)
            ' With a Nothing key the lookup is done with "", so it finds only a row whose key is
            ' empty.
            CMD.Parameters.AddWithValue("@USRbenutzer", If(nUSRbenutzer, ""))
            dr = CMD.ExecuteReader()
            ' The result of Read is not checked. HasRows tells whether the query returned
            ' anything, and only the first row is copied into tmp.
            dr.Read()
            If dr.HasRows = True Then
                ' CheckDBNull converts each column value according to the enum type it is given.
                ' The result of StrType is assigned to the String properties.
                tmp.USRbenutzer = CheckDBNull(dr("USRbenutzer"), enumObjectType.StrType)
                tmp.USRname = CheckDBNull(dr("USRname"), enumObjectType.StrType)
                tmp.USRpassword = CheckDBNull(dr("USRpassword"), enumObjectType.StrType)
                tmp.USRbersystem = CheckDBNull(dr("USRbersystem"), enumObjectType.StrType)
                tmp.USRberbenutzer = CheckDBNull(dr("USRberbenutzer"), enumObjectType.StrType)
                tmp.USRberbasis = CheckDBNull(dr("USRberbasis"), enumObjectType.StrType)
                tmp.USRberadresse = CheckDBNull(dr("USRberadresse"), enumObjectType.StrType)
                tmp.USRbercrm = CheckDBNull(dr("USRbercrm"), enumObjectType.StrType)
                tmp.USRberkvertrag = CheckDBNull(dr("USRberkvertrag"), enumObjectType.StrType)
                tmp.USRberar = CheckDBNull(dr("USRberar"), enumObjectType.StrType)
                tmp.USRberprojekt = CheckDBNull(dr("USRberprojekt"), enumObjectType.StrType)
                tmp.USRberwvertrag = CheckDBNull(dr("USRberwvertrag"), enumObjectType.StrType)
                tmp.USRberer = CheckDBNull(dr("USRberer"), enumObjectType.StrType)
                tmp.USRbermaengel = CheckDBNull(dr("USRbermaengel"), enumObjectType.StrType)
                ' Each of these Try blocks guards a column that may not exist in the result.
                ' Reading a column name that is not in the reader throws, and the Catch then sets
                ' that property's default. Conversion errors inside CheckDBNull are caught the
                ' same way.
                Try
                    tmp.USRbermietverwaltung = CheckDBNull(dr("USRbermietverwaltung"), enumObjectType.StrType)
                Catch ex As Exception
                    ' The fallback for these flag columns is the string "0", not Nothing. Code
                    ' that checks them gets a value even when the column is absent.
                    tmp.USRbermietverwaltung = "0"
                End Try
                Try
                    tmp.USRberelba = CheckDBNull(dr("USRberelba"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRberelba = "0"
                End Try
                Try
                    tmp.USRberERctl = CheckDBNull(dr("USRberERctl"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRberERctl = "0"
                End Try
                Try
                    tmp.USRberERfrei = CheckDBNull(dr("USRberERfrei"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRberERfrei = "0"
                End Try
                Try
                    tmp.USRbersperreVK = CheckDBNull(dr("USRbersperreVK"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRbersperreVK = "0"
                End Try
                Try
                    tmp.USRbersperrePR = CheckDBNull(dr("USRbersperrePR"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRbersperrePR = "0"
                End Try
                Try
                    tmp.USRberdb1 = CheckDBNull(dr("USRberdb1"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRberdb1 = "0"
                End Try
                Try
                    tmp.USRberreport = CheckDBNull(dr("USRberreport"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRberreport = "0"
                End Try
                Try
                    tmp.USRbererbuch = CheckDBNull(dr("USRbererbuch"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRbererbuch = "0"
                End Try
                Try
                    tmp.USRberportal = CheckDBNull(dr("USRberportal"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRberportal = "0"
                End Try
                ' Converted as IntType and stored through the Integer property. A nonzero value in
                ' the table reads back as -1.
                tmp.USRwvoutlook = CheckDBNull(dr("USRwvoutlook"), enumObjectType.IntType)
                tmp.USRchdr1 = CheckDBNull(dr("USRchdr1"), enumObjectType.StrType)
                tmp.USRchdr2 = CheckDBNull(dr("USRchdr2"), enumObjectType.StrType)
                tmp.USRcgridh1 = CheckDBNull(dr("USRcgridh1"), enumObjectType.StrType)
                tmp.USRcgridh2 = CheckDBNull(dr("USRcgridh2"), enumObjectType.StrType)
                tmp.USRcgridr = CheckDBNull(dr("USRcgridr"), enumObjectType.StrType)
                tmp.USRcbot1 = CheckDBNull(dr("USRcbot1"), enumObjectType.StrType)
                tmp.USRcbot2 = CheckDBNull(dr("USRcbot2"), enumObjectType.StrType)
                tmp.USRctab1 = CheckDBNull(dr("USRctab1"), enumObjectType.StrType)
                tmp.USRctab2 = CheckDBNull(dr("USRctab2"), enumObjectType.StrType)
                tmp.USRctaba1 = CheckDBNull(dr("USRctaba1"), enumObjectType.StrType)
                tmp.USRctaba2 = CheckDBNull(dr("USRctaba2"), enumObjectType.StrType)
                tmp.USRctabc1 = CheckDBNull(dr("USRctabc1"), enumObjectType.StrType)
                tmp.USRctabc2 = CheckDBNull(dr("USRctabc2"), enumObjectType.StrType)
                tmp.USRdrucker = CheckDBNull(dr("USRdrucker"), enumObjectType.StrType)
                tmp.USRmailsig = CheckDBNull(dr("USRmailsig"), enumObjectType.StrType)
                ' LongType matches the Long property. This column has no Try, so if it is missing,
                ' the outer Catch ends the whole read with Nothing.
                tmp.USRprojektnr = CheckDBNull(dr("USRprojektnr"), enumObjectType.LongType)
                tmp.USRkurzz = CheckDBNull(dr("USRkurzz"), enumObjectType.StrType)
                tmp.USRinfo = CheckDBNull(dr("USRinfo"), enumObjectType.StrType)
                tmp.USRcontactFolder = CheckDBNull(dr("USRcontactFolder"), enumObjectType.StrType)
                ' Unlike the columns just above, a missing USRcontactSelect does not abort the
                ' read. It becomes "".
                Try
                    tmp.USRcontactSelect = CheckDBNull(dr("USRcontactSelect"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRcontactSelect = ""
                End Try
                tmp.USRlogindata = CheckDBNull(dr("USRlogindata"), enumObjectType.StrType)
                tmp.USRinaktiv = CheckDBNull(dr("USRinaktiv"), enumObjectType.IntType)
                ' USRreset is read without a guard, so the column must exist for Read_BENUTZER to
                ' return a user at all.
                tmp.USRreset = CheckDBNull(dr("USRreset"), enumObjectType.StrType)
                tmp.USRlickey = CheckDBNull(dr("USRlickey"), enumObjectType.StrType)
                ' The Catch is empty, so a missing USRlickey2 column leaves the property at
                ' Nothing rather than at a default value.
                Try
                    tmp.USRlickey2 = CheckDBNull(dr("USRlickey2"), enumObjectType.StrType)
                Catch ex As Exception
                End Try
                Try
                    tmp.USRtapiline = CheckDBNull(dr("USRtapiline"), enumObjectType.StrType)
                Catch ex As Exception
                End Try
                ' Each fallback below is a fixed literal used only when the column cannot be read.
                ' The plain-text defaults are "A", "pdf", "C", "B", "0" and "N", and USRdokklasse
                ' falls back to Nothing.
                Try
                    tmp.USRland = CheckDBNull(dr("USRland"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRland = "A"
                End Try
                Try
                    tmp.USRpdf = CheckDBNull(dr("USRpdf"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRpdf = "pdf"
                End Try
                Try
                    tmp.USRwvctl = CheckDBNull(dr("USRwvctl"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRwvctl = "C"
                End Try
                Try
                    tmp.USRmailsubject = CheckDBNull(dr("USRmailsubject"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRmailsubject = "B"
                End Try
                Try
                    tmp.USRkategorie = CheckDBNull(dr("USRkategorie"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRkategorie = "0"
                End Try
                ' Here the fallback is Nothing, not "". Later code that tests this property sees
                ' the same thing as for a row never filled in.
                Try
                    tmp.USRdokklasse = CheckDBNull(dr("USRdokklasse"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRdokklasse = Nothing
                End Try
                Try
                    tmp.USRbereich = CheckDBNull(dr("USRbereich"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRbereich = "0"
                End Try
                Try
                    tmp.USRbereichStd = CheckDBNull(dr("USRbereichStd"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRbereichStd = "0"
                End Try
                Try
                    tmp.USRvertraulich = CheckDBNull(dr("USRvertraulich"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRvertraulich = "0"
                End Try
                Try
                    tmp.USRvtlselect = CheckDBNull(dr("USRvtlselect"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRvtlselect = "N"
                End Try
                Try
                    tmp.USRunterschrift = CheckDBNull(dr("USRunterschrift"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRunterschrift = ""
                End Try
                ' The fallbacks for email, style and signature are "", so string operations on
                ' them do not meet Nothing when the column is absent.
                Try
                    tmp.USRemail = CheckDBNull(dr("USRemail"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRemail = ""
                End Try
                Try
                    tmp.USRstyle = CheckDBNull(dr("USRstyle"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRstyle = ""
                End Try
                Try
                    tmp.USRabteilung = CheckDBNull(dr("USRabteilung"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRabteilung = "0"
                End Try
                ' If the column is missing, Nothing for a Date gives the default 01/01/0001.
                ' Update_BENUTZER_login would write that value back as text.
                Try
                    tmp.USRlastlogin = CheckDBNull(dr("USRlastlogin"), enumObjectType.DateType)
                Catch ex As Exception
                    tmp.USRlastlogin = Nothing
                End Try
                ' The audit and marker columns have no guard, so a schema without any of them
                ' makes the read fail and return Nothing.
                tmp.USRloek = CheckDBNull(dr("USRloek"), enumObjectType.StrType)
                tmp.USReruser = CheckDBNull(dr("USReruser"), enumObjectType.StrType)
                tmp.USRerda = CheckDBNull(dr("USRerda"), enumObjectType.DateType)
                tmp.USRaeuser = CheckDBNull(dr("USRaeuser"), enumObjectType.StrType)
                tmp.USRaeda = CheckDBNull(dr("USRaeda"), enumObjectType.DateType)
            Else
                ' No matching row: Nothing goes back to the caller, which is what Update_BENUTZER
                ' tests on its first step.
                tmp = Nothing
            End If
            ' The reader is closed before returning, so gCnn is free for the next command on the
            ' same connection.
            dr.Close()
            Return tmp
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Read_BENUTZER")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same mapping as the other Read_BENUTZER, but on a connection supplied by the caller. It
    ''' never uses the gUSR shortcut, so every call queries the database.
    ''' </summary>
    Public Function Read_BENUTZER(ByVal nUSRbenutzer As String, ByVal nCnnThread As OleDbConnection) As BENUTZER
        Dim CMD As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strQRY As String
        Dim tmp As New BENUTZER
        Try

            strQRY = "SELECT * FROM BENUTZER WHERE USRbenutzer = ?"

            ' The command is bound to nCnnThread. That connection has to be open, and it must not
            ' have another reader open on it.
            CMD = New OleDbCommand(strQRY, nCnnThread)
            CMD.Parameters.AddWithValue("@USRbenutzer", If(nUSRbenutzer, ""))
            dr = CMD.ExecuteReader()
            dr.Read()
            If dr.HasRows = True Then
                tmp.USRbenutzer = CheckDBNull(dr("USRbenutzer"), enumObjectType.StrType)
                tmp.USRname = CheckDBNull(dr("USRname"), enumObjectType.StrType)
                tmp.USRpassword = CheckDBNull(dr("USRpassword"), enumObjectType.StrType)
                tmp.USRbersystem = CheckDBNull(dr("USRbersystem"), enumObjectType.StrType)
                tmp.USRberbenutzer = CheckDBNull(dr("USRberbenutzer"), enumObjectType.StrType)
                tmp.USRberbasis = CheckDBNull(dr("USRberbasis"), enumObjectType.StrType)
                tmp.USRberadresse = CheckDBNull(dr("USRberadresse"), enumObjectType.StrType)
                tmp.USRbercrm = CheckDBNull(dr("USRbercrm"), enumObjectType.StrType)
                tmp.USRberkvertrag = CheckDBNull(dr("USRberkvertrag"), enumObjectType.StrType)
                tmp.USRberar = CheckDBNull(dr("USRberar"), enumObjectType.StrType)
                tmp.USRberprojekt = CheckDBNull(dr("USRberprojekt"), enumObjectType.StrType)
                tmp.USRberwvertrag = CheckDBNull(dr("USRberwvertrag"), enumObjectType.StrType)
                tmp.USRberer = CheckDBNull(dr("USRberer"), enumObjectType.StrType)
                tmp.USRbermaengel = CheckDBNull(dr("USRbermaengel"), enumObjectType.StrType)
                ' Same column guards and fallbacks as in the gCnn overload. A schema change
                ' handled in one overload needs the same change in the other.
                Try
                    tmp.USRbermietverwaltung = CheckDBNull(dr("USRbermietverwaltung"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRbermietverwaltung = "0"
                End Try
                Try
                    tmp.USRberelba = CheckDBNull(dr("USRberelba"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRberelba = "0"
                End Try
                Try
                    tmp.USRberERctl = CheckDBNull(dr("USRberERctl"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRberERctl = "0"
                End Try
                Try
                    tmp.USRberERfrei = CheckDBNull(dr("USRberERfrei"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRberERfrei = "0"
                End Try
                Try
                    tmp.USRbersperreVK = CheckDBNull(dr("USRbersperreVK"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRbersperreVK = "0"
                End Try
                Try
                    tmp.USRbersperrePR = CheckDBNull(dr("USRbersperrePR"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRbersperrePR = "0"
                End Try
                Try
                    tmp.USRberdb1 = CheckDBNull(dr("USRberdb1"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRberdb1 = "0"
                End Try
                Try
                    tmp.USRberreport = CheckDBNull(dr("USRberreport"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRberreport = "0"
                End Try
                Try
                    tmp.USRbererbuch = CheckDBNull(dr("USRbererbuch"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRbererbuch = "0"
                End Try
                Try
                    tmp.USRberportal = CheckDBNull(dr("USRberportal"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRberportal = "0"
                End Try
                ' IntType, written into the Integer property, so values read back as 0 or -1.
                tmp.USRwvoutlook = CheckDBNull(dr("USRwvoutlook"), enumObjectType.IntType)
                tmp.USRchdr1 = CheckDBNull(dr("USRchdr1"), enumObjectType.StrType)
                tmp.USRchdr2 = CheckDBNull(dr("USRchdr2"), enumObjectType.StrType)
                tmp.USRcgridh1 = CheckDBNull(dr("USRcgridh1"), enumObjectType.StrType)
                tmp.USRcgridh2 = CheckDBNull(dr("USRcgridh2"), enumObjectType.StrType)
                tmp.USRcgridr = CheckDBNull(dr("USRcgridr"), enumObjectType.StrType)
                tmp.USRcbot1 = CheckDBNull(dr("USRcbot1"), enumObjectType.StrType)
                tmp.USRcbot2 = CheckDBNull(dr("USRcbot2"), enumObjectType.StrType)
                tmp.USRctab1 = CheckDBNull(dr("USRctab1"), enumObjectType.StrType)
                tmp.USRctab2 = CheckDBNull(dr("USRctab2"), enumObjectType.StrType)
                tmp.USRctaba1 = CheckDBNull(dr("USRctaba1"), enumObjectType.StrType)
                tmp.USRctaba2 = CheckDBNull(dr("USRctaba2"), enumObjectType.StrType)
                tmp.USRctabc1 = CheckDBNull(dr("USRctabc1"), enumObjectType.StrType)
                tmp.USRctabc2 = CheckDBNull(dr("USRctabc2"), enumObjectType.StrType)
                tmp.USRdrucker = CheckDBNull(dr("USRdrucker"), enumObjectType.StrType)
                tmp.USRmailsig = CheckDBNull(dr("USRmailsig"), enumObjectType.StrType)
                tmp.USRprojektnr = CheckDBNull(dr("USRprojektnr"), enumObjectType.LongType)
                tmp.USRkurzz = CheckDBNull(dr("USRkurzz"), enumObjectType.StrType)
                tmp.USRinfo = CheckDBNull(dr("USRinfo"), enumObjectType.StrType)
                tmp.USRcontactFolder = CheckDBNull(dr("USRcontactFolder"), enumObjectType.StrType)
                Try
                    tmp.USRcontactSelect = CheckDBNull(dr("USRcontactSelect"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRcontactSelect = ""
                End Try
                tmp.USRlogindata = CheckDBNull(dr("USRlogindata"), enumObjectType.StrType)
                tmp.USRinaktiv = CheckDBNull(dr("USRinaktiv"), enumObjectType.IntType)
                tmp.USRreset = CheckDBNull(dr("USRreset"), enumObjectType.StrType)
                tmp.USRlickey = CheckDBNull(dr("USRlickey"), enumObjectType.StrType)
                Try
                    tmp.USRlickey2 = CheckDBNull(dr("USRlickey2"), enumObjectType.StrType)
                Catch ex As Exception
                End Try
                Try
                    tmp.USRtapiline = CheckDBNull(dr("USRtapiline"), enumObjectType.StrType)
                Catch ex As Exception
                End Try
                Try
                    tmp.USRland = CheckDBNull(dr("USRland"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRland = "A"
                End Try
                Try
                    tmp.USRpdf = CheckDBNull(dr("USRpdf"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRpdf = "pdf"
                End Try
                Try
                    tmp.USRwvctl = CheckDBNull(dr("USRwvctl"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRwvctl = "C"
                End Try
                Try
                    tmp.USRmailsubject = CheckDBNull(dr("USRmailsubject"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRmailsubject = "B"
                End Try
                Try
                    tmp.USRkategorie = CheckDBNull(dr("USRkategorie"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRkategorie = "0"
                End Try
                Try
                    tmp.USRdokklasse = CheckDBNull(dr("USRdokklasse"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRdokklasse = Nothing
                End Try
                Try
                    tmp.USRbereich = CheckDBNull(dr("USRbereich"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRbereich = "0"
                End Try
                Try
                    tmp.USRbereichStd = CheckDBNull(dr("USRbereichStd"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRbereichStd = "0"
                End Try
                Try
                    tmp.USRvertraulich = CheckDBNull(dr("USRvertraulich"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRvertraulich = "0"
                End Try
                Try
                    tmp.USRvtlselect = CheckDBNull(dr("USRvtlselect"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRvtlselect = "N"
                End Try
                Try
                    tmp.USRunterschrift = CheckDBNull(dr("USRunterschrift"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRunterschrift = ""
                End Try
                Try
                    tmp.USRemail = CheckDBNull(dr("USRemail"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRemail = ""
                End Try
                Try
                    tmp.USRstyle = CheckDBNull(dr("USRstyle"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRstyle = ""
                End Try
                Try
                    tmp.USRabteilung = CheckDBNull(dr("USRabteilung"), enumObjectType.StrType)
                Catch ex As Exception
                    tmp.USRabteilung = "0"
                End Try
                Try
                    tmp.USRlastlogin = CheckDBNull(dr("USRlastlogin"), enumObjectType.DateType)
                Catch ex As Exception
                    tmp.USRlastlogin = Nothing
                End Try
                tmp.USRloek = CheckDBNull(dr("USRloek"), enumObjectType.StrType)
                tmp.USReruser = CheckDBNull(dr("USReruser"), enumObjectType.StrType)
                tmp.USRerda = CheckDBNull(dr("USRerda"), enumObjectType.DateType)
                tmp.USRaeuser = CheckDBNull(dr("USRaeuser"), enumObjectType.StrType)
                tmp.USRaeda = CheckDBNull(dr("USRaeda"), enumObjectType.DateType)
            Else
                ' As in the other overload, a missing row returns Nothing.
                tmp = Nothing
            End If
            ' Closing here releases nCnnThread for the caller's next command.
            dr.Close()
            Return tmp
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Read_BENUTZER")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fetches only USRlogindata for the key. The returned object has that one property set and all
    ''' others at their defaults, so it is not suited to passing into Update_BENUTZER.
    ''' </summary>
    Public Function Read_BENUTZER_login(ByVal nUSRbenutzer As String) As BENUTZER
        Dim CMD As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strQRY As String
        Dim tmp As New BENUTZER
        Try

            strQRY = "SELECT USRlogindata FROM BENUTZER WHERE USRbenutzer = ?"

            CMD = New OleDbCommand(strQRY, gCnn)
            CMD.Parameters.AddWithValue("@USRbenutzer", If(nUSRbenutzer, ""))
            dr = CMD.ExecuteReader()
            dr.Read()
            If dr.HasRows = True Then
                ' Only this column is selected, so reading any other column name from dr would
                ' throw.
                tmp.USRlogindata = CheckDBNull(dr("USRlogindata"), enumObjectType.StrType)
            Else
                ' Nothing means there is no row for the key.
                tmp = Nothing
            End If
            dr.Close()
            Return tmp
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces every double quote with a single quote in the string properties listed below, on
    ''' the object passed in. Because the parameter is typed Object, each property is resolved by
    ''' late binding at run time. For example, a name typed as Ab"C is stored as Ab'C. Properties
    ''' not listed, such as USRdrucker, USRland or USRpdf, are written with their quotes unchanged.
    ''' </summary>
    Private Function Replace_Az(ByVal mBENUTZER As Object) As BENUTZER
        ' Chr(34) is the double-quote character. Each line reads and assigns back one property on
        ' the caller's instance.
        mBENUTZER.USRbenutzer = Replace(mBENUTZER.USRbenutzer, Chr(34), "'")
        mBENUTZER.USRname = Replace(mBENUTZER.USRname, Chr(34), "'")
        mBENUTZER.USRpassword = Replace(mBENUTZER.USRpassword, Chr(34), "'")
        mBENUTZER.USRbersystem = Replace(mBENUTZER.USRbersystem, Chr(34), "'")
        mBENUTZER.USRberbenutzer = Replace(mBENUTZER.USRberbenutzer, Chr(34), "'")
        mBENUTZER.USRberbasis = Replace(mBENUTZER.USRberbasis, Chr(34), "'")
        mBENUTZER.USRberadresse = Replace(mBENUTZER.USRberadresse, Chr(34), "'")
        mBENUTZER.USRbercrm = Replace(mBENUTZER.USRbercrm, Chr(34), "'")
        mBENUTZER.USRberkvertrag = Replace(mBENUTZER.USRberkvertrag, Chr(34), "'")
        mBENUTZER.USRberar = Replace(mBENUTZER.USRberar, Chr(34), "'")
        mBENUTZER.USRberprojekt = Replace(mBENUTZER.USRberprojekt, Chr(34), "'")
        mBENUTZER.USRberwvertrag = Replace(mBENUTZER.USRberwvertrag, Chr(34), "'")
        mBENUTZER.USRberer = Replace(mBENUTZER.USRberer, Chr(34), "'")
        mBENUTZER.USRbermaengel = Replace(mBENUTZER.USRbermaengel, Chr(34), "'")
        mBENUTZER.USRbermietverwaltung = Replace(mBENUTZER.USRbermietverwaltung, Chr(34), "'")
        mBENUTZER.USRchdr1 = Replace(mBENUTZER.USRchdr1, Chr(34), "'")
        mBENUTZER.USRchdr2 = Replace(mBENUTZER.USRchdr2, Chr(34), "'")
        mBENUTZER.USRcgridh1 = Replace(mBENUTZER.USRcgridh1, Chr(34), "'")
        mBENUTZER.USRcgridh2 = Replace(mBENUTZER.USRcgridh2, Chr(34), "'")
        mBENUTZER.USRcgridr = Replace(mBENUTZER.USRcgridr, Chr(34), "'")
        mBENUTZER.USRcbot1 = Replace(mBENUTZER.USRcbot1, Chr(34), "'")
        mBENUTZER.USRcbot2 = Replace(mBENUTZER.USRcbot2, Chr(34), "'")
        mBENUTZER.USRctab1 = Replace(mBENUTZER.USRctab1, Chr(34), "'")
        mBENUTZER.USRctab2 = Replace(mBENUTZER.USRctab2, Chr(34), "'")
        mBENUTZER.USRctaba1 = Replace(mBENUTZER.USRctaba1, Chr(34), "'")
        mBENUTZER.USRctaba2 = Replace(mBENUTZER.USRctaba2, Chr(34), "'")
        mBENUTZER.USRctabc1 = Replace(mBENUTZER.USRctabc1, Chr(34), "'")
        mBENUTZER.USRctabc2 = Replace(mBENUTZER.USRctabc2, Chr(34), "'")
        mBENUTZER.USRmailsig = Replace(mBENUTZER.USRmailsig, Chr(34), "'")
        mBENUTZER.USRkurzz = Replace(mBENUTZER.USRkurzz, Chr(34), "'")
        mBENUTZER.USRinfo = Replace(mBENUTZER.USRinfo, Chr(34), "'")
        mBENUTZER.USRcontactFolder = Replace(mBENUTZER.USRcontactFolder, Chr(34), "'")
        mBENUTZER.USRlickey = Replace(mBENUTZER.USRlickey, Chr(34), "'")
        mBENUTZER.USRlickey2 = Replace(mBENUTZER.USRlickey2, Chr(34), "'")
        mBENUTZER.USRtapiline = Replace(mBENUTZER.USRtapiline, Chr(34), "'")
        mBENUTZER.USRemail = Replace(mBENUTZER.USRemail, Chr(34), "'")
        mBENUTZER.USRstyle = Replace(mBENUTZER.USRstyle, Chr(34), "'")
        ' Runs after the marker rule, and " " and "*" contain no quotes, so this line leaves
        ' USRloek unchanged in both callers.
        mBENUTZER.USRloek = Replace(mBENUTZER.USRloek, Chr(34), "'")
        mBENUTZER.USReruser = Replace(mBENUTZER.USReruser, Chr(34), "'")
        mBENUTZER.USRaeuser = Replace(mBENUTZER.USRaeuser, Chr(34), "'")

        ' Both callers use Call and ignore this return value. The useful effect is the change made
        ' to the object in place.
        Return mBENUTZER
    End Function


    ''' <summary>
    ''' The properties below are plain pass-throughs to their m-prefixed fields, except where the
    ''' property type differs from the field type.
    ''' </summary>
    Property USRbenutzer() As String
        Get
            Return Me.mUSRbenutzer
        End Get
        Set(ByVal Value As String)
            Me.mUSRbenutzer = Value
        End Set
    End Property

    Property USRname() As String
        Get
            Return Me.mUSRname
        End Get
        Set(ByVal Value As String)
            Me.mUSRname = Value
        End Set
    End Property

    Property USRpassword() As String
        Get
            Return Me.mUSRpassword
        End Get
        Set(ByVal Value As String)
            Me.mUSRpassword = Value
        End Set
    End Property

    Property USRbersystem() As String
        Get
            Return Me.mUSRbersystem
        End Get
        Set(ByVal Value As String)
            Me.mUSRbersystem = Value
        End Set
    End Property

    Property USRberbenutzer() As String
        Get
            Return Me.mUSRberbenutzer
        End Get
        Set(ByVal Value As String)
            Me.mUSRberbenutzer = Value
        End Set
    End Property

    Property USRberbasis() As String
        Get
            Return Me.mUSRberbasis
        End Get
        Set(ByVal Value As String)
            Me.mUSRberbasis = Value
        End Set
    End Property

    Property USRberadresse() As String
        Get
            Return Me.mUSRberadresse
        End Get
        Set(ByVal Value As String)
            Me.mUSRberadresse = Value
        End Set
    End Property

    Property USRbercrm() As String
        Get
            Return Me.mUSRbercrm
        End Get
        Set(ByVal Value As String)
            Me.mUSRbercrm = Value
        End Set
    End Property

    Property USRberkvertrag() As String
        Get
            Return Me.mUSRberkvertrag
        End Get
        Set(ByVal Value As String)
            Me.mUSRberkvertrag = Value
        End Set
    End Property

    Property USRberar() As String
        Get
            Return Me.mUSRberar
        End Get
        Set(ByVal Value As String)
            Me.mUSRberar = Value
        End Set
    End Property

    Property USRberprojekt() As String
        Get
            Return Me.mUSRberprojekt
        End Get
        Set(ByVal Value As String)
            Me.mUSRberprojekt = Value
        End Set
    End Property

    Property USRberwvertrag() As String
        Get
            Return Me.mUSRberwvertrag
        End Get
        Set(ByVal Value As String)
            Me.mUSRberwvertrag = Value
        End Set
    End Property

    Property USRberer() As String
        Get
            Return Me.mUSRberer
        End Get
        Set(ByVal Value As String)
            Me.mUSRberer = Value
        End Set
    End Property

    Property USRbermaengel() As String
        Get
            Return Me.mUSRbermaengel
        End Get
        Set(ByVal Value As String)
            Me.mUSRbermaengel = Value
        End Set
    End Property

    Property USRbermietverwaltung() As String
        Get
            Return Me.mUSRbermietverwaltung
        End Get
        Set(ByVal Value As String)
            Me.mUSRbermietverwaltung = Value
        End Set
    End Property

    Property USRberelba() As String
        Get
            Return Me.mUSRberelba
        End Get
        Set(ByVal Value As String)
            Me.mUSRberelba = Value
        End Set
    End Property

    Property USRberERctl() As String
        Get
            Return Me.mUSRberERctl
        End Get
        Set(ByVal Value As String)
            Me.mUSRberERctl = Value
        End Set
    End Property

    Property USRberERfrei() As String
        Get
            Return Me.mUSRberERfrei
        End Get
        Set(ByVal Value As String)
            Me.mUSRberERfrei = Value
        End Set
    End Property

    ''' <summary>
    ''' The Integer is converted to the Boolean field when set and back when read. 0 round-trips as
    ''' 0, and any other value comes back as -1.
    ''' </summary>
    Property USRwvoutlook() As Integer
        Get
            Return Me.mUSRwvoutlook
        End Get
        Set(ByVal Value As Integer)
            Me.mUSRwvoutlook = Value
        End Set
    End Property

    Property USRchdr1() As String
        Get
            Return Me.mUSRchdr1
        End Get
        Set(ByVal Value As String)
            Me.mUSRchdr1 = Value
        End Set
    End Property

    Property USRchdr2() As String
        Get
            Return Me.mUSRchdr2
        End Get
        Set(ByVal Value As String)
            Me.mUSRchdr2 = Value
        End Set
    End Property

    Property USRcgridh1() As String
        Get
            Return Me.mUSRcgridh1
        End Get
        Set(ByVal Value As String)
            Me.mUSRcgridh1 = Value
        End Set
    End Property

    Property USRcgridh2() As String
        Get
            Return Me.mUSRcgridh2
        End Get
        Set(ByVal Value As String)
            Me.mUSRcgridh2 = Value
        End Set
    End Property

    Property USRcgridr() As String
        Get
            Return Me.mUSRcgridr
        End Get
        Set(ByVal Value As String)
            Me.mUSRcgridr = Value
        End Set
    End Property

    Property USRcbot1() As String
        Get
            Return Me.mUSRcbot1
        End Get
        Set(ByVal Value As String)
            Me.mUSRcbot1 = Value
        End Set
    End Property

    Property USRcbot2() As String
        Get
            Return Me.mUSRcbot2
        End Get
        Set(ByVal Value As String)
            Me.mUSRcbot2 = Value
        End Set
    End Property

    Property USRctab1() As String
        Get
            Return Me.mUSRctab1
        End Get
        Set(ByVal Value As String)
            Me.mUSRctab1 = Value
        End Set
    End Property

    Property USRctab2() As String
        Get
            Return Me.mUSRctab2
        End Get
        Set(ByVal Value As String)
            Me.mUSRctab2 = Value
        End Set
    End Property

    Property USRctaba1() As String
        Get
            Return Me.mUSRctaba1
        End Get
        Set(ByVal Value As String)
            Me.mUSRctaba1 = Value
        End Set
    End Property

    Property USRctaba2() As String
        Get
            Return Me.mUSRctaba2
        End Get
        Set(ByVal Value As String)
            Me.mUSRctaba2 = Value
        End Set
    End Property

    Property USRctabc1() As String
        Get
            Return Me.mUSRctabc1
        End Get
        Set(ByVal Value As String)
            Me.mUSRctabc1 = Value
        End Set
    End Property

    Property USRctabc2() As String
        Get
            Return Me.mUSRctabc2
        End Get
        Set(ByVal Value As String)
            Me.mUSRctabc2 = Value
        End Set
    End Property

    Property USRdrucker() As String
        Get
            Return Me.mUSRdrucker
        End Get
        Set(ByVal Value As String)
            Me.mUSRdrucker = Value
        End Set
    End Property

    Property USRmailsig() As String
        Get
            Return Me.mUSRmailsig
        End Get
        Set(ByVal Value As String)
            Me.mUSRmailsig = Value
        End Set
    End Property

    Property USRinfo() As String
        Get
            Return Me.mUSRinfo
        End Get
        Set(ByVal Value As String)
            Me.mUSRinfo = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns by assigning to the property name, which has the same effect as Return.
    ''' </summary>
    Property USRprojektnr() As Long
        Get
            USRprojektnr = Me.mUSRprojektnr
        End Get
        Set(ByVal Value As Long)
            Me.mUSRprojektnr = Value
        End Set
    End Property

    Property USRkurzz() As String
        Get
            Return Me.mUSRkurzz
        End Get
        Set(ByVal Value As String)
            Me.mUSRkurzz = Value
        End Set
    End Property

    Property USRcontactFolder() As String
        Get
            Return Me.mUSRcontactFolder
        End Get
        Set(ByVal Value As String)
            Me.mUSRcontactFolder = Value
        End Set
    End Property

    Property USRcontactSelect() As String
        Get
            Return Me.mUSRcontactSelect
        End Get
        Set(ByVal Value As String)
            Me.mUSRcontactSelect = Value
        End Set
    End Property

    Property USRlogindata() As String
        Get
            Return Me.mUSRlogindata
        End Get
        Set(ByVal Value As String)
            Me.mUSRlogindata = Value
        End Set
    End Property

    ''' <summary>
    ''' The same Boolean/Integer conversion as USRwvoutlook: the caller gets 0 or -1 regardless of
    ''' the nonzero value that was set.
    ''' </summary>
    Property USRinaktiv() As Integer
        Get
            Return Me.mUSRinaktiv
        End Get
        Set(ByVal Value As Integer)
            Me.mUSRinaktiv = Value
        End Set
    End Property

    Property USRreset() As String
        Get
            Return Me.mUSRreset
        End Get
        Set(ByVal Value As String)
            Me.mUSRreset = Value
        End Set
    End Property

    Property USRlickey() As String
        Get
            Return Me.mUSRlickey
        End Get
        Set(ByVal Value As String)
            Me.mUSRlickey = Value
        End Set
    End Property

    Property USRlickey2() As String
        Get
            Return Me.mUSRlickey2
        End Get
        Set(ByVal Value As String)
            Me.mUSRlickey2 = Value
        End Set
    End Property

    Property USRtapiline() As String
        Get
            Return Me.mUSRtapiline
        End Get
        Set(ByVal Value As String)
            Me.mUSRtapiline = Value
        End Set
    End Property

    Property USRland() As String
        Get
            Return Me.mUSRland
        End Get
        Set(ByVal Value As String)
            Me.mUSRland = Value
        End Set
    End Property

    Property USRpdf() As String
        Get
            Return Me.mUSRpdf
        End Get
        Set(ByVal Value As String)
            Me.mUSRpdf = Value
        End Set
    End Property

    Property USRwvctl() As String
        Get
            Return Me.mUSRwvctl
        End Get
        Set(ByVal Value As String)
            Me.mUSRwvctl = Value
        End Set
    End Property

    Property USRmailsubject() As String
        Get
            Return Me.mUSRmailsubject
        End Get
        Set(ByVal Value As String)
            Me.mUSRmailsubject = Value
        End Set
    End Property

    Property USRkategorie() As String
        Get
            Return Me.mUSRkategorie
        End Get
        Set(ByVal Value As String)
            Me.mUSRkategorie = Value
        End Set
    End Property

    Property USRdokklasse() As String
        Get
            Return Me.mUSRdokklasse
        End Get
        Set(ByVal Value As String)
            Me.mUSRdokklasse = Value
        End Set
    End Property

    Property USRbereich() As String
        Get
            Return Me.mUSRbereich
        End Get
        Set(ByVal Value As String)
            Me.mUSRbereich = Value
        End Set
    End Property

    Property USRvertraulich() As String
        Get
            Return Me.mUSRvertraulich
        End Get
        Set(ByVal Value As String)
            Me.mUSRvertraulich = Value
        End Set
    End Property

    Property USRvtlselect() As String
        Get
            Return Me.mUSRvtlselect
        End Get
        Set(ByVal Value As String)
            Me.mUSRvtlselect = Value
        End Set
    End Property

    Property USRunterschrift() As String
        Get
            Return Me.mUSRunterschrift
        End Get
        Set(ByVal Value As String)
            Me.mUSRunterschrift = Value
        End Set
    End Property

    Property USRemail() As String
        Get
            Return Me.mUSRemail
        End Get
        Set(ByVal Value As String)
            Me.mUSRemail = Value
        End Set
    End Property

    Property USRstyle() As String
        Get
            Return Me.mUSRstyle
        End Get
        Set(ByVal Value As String)
            Me.mUSRstyle = Value
        End Set
    End Property

    Property USRabteilung() As String
        Get
            Return Me.mUSRabteilung
        End Get
        Set(ByVal Value As String)
            Me.mUSRabteilung = Value
        End Set
    End Property

    Property USRloek() As String
        Get
            Return Me.mUSRloek
        End Get
        Set(ByVal Value As String)
            Me.mUSRloek = Value
        End Set
    End Property

    Property USReruser() As String
        Get
            Return Me.mUSReruser
        End Get
        Set(ByVal Value As String)
            Me.mUSReruser = Value
        End Set
    End Property

    ''' <summary>
    ''' Update_BENUTZER writes this value back as text. A BENUTZER built without a read therefore
    ''' carries 01/01/0001 into the row.
    ''' </summary>
    Property USRerda() As Date
        Get
            Return Me.mUSRerda
        End Get
        Set(ByVal Value As Date)
            Me.mUSRerda = Value
        End Set
    End Property

    Property USRaeuser() As String
        Get
            Return Me.mUSRaeuser
        End Get
        Set(ByVal Value As String)
            Me.mUSRaeuser = Value
        End Set
    End Property

    ''' <summary>
    ''' Update_BENUTZER passes this value to CheckAEDA, so it has to be the value that was stored
    ''' when the object was read.
    ''' </summary>
    Property USRaeda() As Date
        Get
            Return Me.mUSRaeda
        End Get
        Set(ByVal Value As Date)
            Me.mUSRaeda = Value
        End Set
    End Property

    Property USRbersperreVK() As String
        Get
            Return Me.mUSRbersperreVK
        End Get
        Set(ByVal Value As String)
            Me.mUSRbersperreVK = Value
        End Set
    End Property

    Property USRbersperrePR() As String
        Get
            Return Me.mUSRbersperrePR
        End Get
        Set(ByVal Value As String)
            Me.mUSRbersperrePR = Value
        End Set
    End Property

    Property USRberdb1() As String
        Get
            Return Me.mUSRberdb1
        End Get
        Set(ByVal Value As String)
            Me.mUSRberdb1 = Value
        End Set
    End Property

    Property USRberreport() As String
        Get
            Return Me.mUSRberreport
        End Get
        Set(ByVal Value As String)
            Me.mUSRberreport = Value
        End Set
    End Property

    Property USRbererbuch() As String
        Get
            Return Me.mUSRbererbuch
        End Get
        Set(ByVal Value As String)
            Me.mUSRbererbuch = Value
        End Set
    End Property

    Property USRbereichStd() As String
        Get
            Return Me.mUSRbereichStd
        End Get
        Set(ByVal Value As String)
            Me.mUSRbereichStd = Value
        End Set
    End Property

    Property USRberportal() As String
        Get
            Return Me.mUSRberportal
        End Get
        Set(ByVal Value As String)
            Me.mUSRberportal = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the value that Update_BENUTZER_login writes. It stays at the Date default until it
    ''' is set or read.
    ''' </summary>
    Property USRlastlogin() As Date
        Get
            Return Me.mUSRlastlogin
        End Get
        Set(ByVal Value As Date)
            Me.mUSRlastlogin = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared lookup that returns the name for a user key. If no row matches, the function falls
    ''' through to Exit Function and returns Nothing.
    ''' </summary>
    Public Shared Function GetF_USRname(ByVal nUSRbenutzer As String) As String
        Dim CMD As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strQRY As String
        Dim rv As String

        'On Error GoTo L0
        strQRY = "Select USRname from BENUTZER WHERE USRbenutzer = ?"

        CMD = New OleDbCommand(strQRY, gCnn)
        ' Nothing is looked up as "", the same as in the other key queries.
        CMD.Parameters.AddWithValue("@USRbenutzer", If(nUSRbenutzer, ""))
        dr = CMD.ExecuteReader()

        ' The Return inside the loop means it runs at most once, so the first row decides the
        ' result.
        While dr.Read()
            rv = CheckDBNull(dr("USRname"), enumObjectType.StrType)
            ' The reader is closed before returning, so gCnn can take the next command.
            dr.Close()
            Return rv
        End While

        ' Reached only when the query returned no row. The reader is closed and String's default
        ' Nothing is returned.
        dr.Close()

        Exit Function
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in GetF_USRname")
        GetF_USRname = False
    End Function

    ''' <summary>
    ''' Shared lookup that returns the email address stored for a user key. As with GetF_USRname, no
    ''' match gives Nothing.
    ''' </summary>
    Public Shared Function GetF_USRemail(ByVal nUSRbenutzer As String) As String
        Dim CMD As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strQRY As String
        Dim rv As String

        'On Error GoTo L0
        strQRY = "Select USRemail from BENUTZER WHERE USRbenutzer = ?"

        CMD = New OleDbCommand(strQRY, gCnn)
        CMD.Parameters.AddWithValue("@USRbenutzer", If(nUSRbenutzer, ""))
        dr = CMD.ExecuteReader()

        ' Stops at the first row, so if several rows matched, the provider's order would decide
        ' which email is returned.
        While dr.Read()
            rv = CheckDBNull(dr("USRemail"), enumObjectType.StrType)
            dr.Close()
            Return rv
        End While

        ' Closed on the no-row path as well, so the shared connection is not left with an open
        ' reader.
        dr.Close()

        Exit Function
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in GetF_USRname")
        GetF_USRemail = False
    End Function

    ''' <summary>
    ''' Reverse lookup from an email address to a user key. Email is not the key, so several users
    ''' may share an address, and only the first row the provider returns is used.
    ''' </summary>
    Public Shared Function GetF_USRbenutzer(ByVal nUSRemail As String) As String
        Dim CMD As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strQRY As String
        Dim rv As String

        'On Error GoTo L0
        strQRY = "Select USRbenutzer from BENUTZER WHERE USRemail = ?"

        CMD = New OleDbCommand(strQRY, gCnn)
        ' A Nothing address is searched as "", which finds users whose stored email is empty.
        CMD.Parameters.AddWithValue("@USRemail", If(nUSRemail, ""))
        dr = CMD.ExecuteReader()

        While dr.Read()
            ' Unlike the two lookups above, the value is assigned directly without CheckDBNull.
            rv = dr("USRbenutzer")
            dr.Close()
            Return rv
        End While

        ' No user with that address: the reader is closed and the function returns Nothing.
        dr.Close()

        Exit Function
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in GetF_USRname")
        GetF_USRbenutzer = False
    End Function

End Class
