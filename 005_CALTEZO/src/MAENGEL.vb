' Holds one row of the MAENGEL table, together with texts looked up from related tables, and moves
' it between the object and the database over the shared connection gCnn. Read_MAENGEL loads a row
' with its project, trade and address texts. Insert_MAENGEL and Update_MAENGEL write the whole
' row, while the other Update_ methods write only a few columns. The SQL puts numbers, dates and
' flags straight into the statement text and binds text fields as positional parameters through
' AddTextParams, so the ? markers and the argument list must stay in the same order.
' Delete_MAENGEL removes the row, then its dependent rows in other tables, and can step back a
' number counter.
Imports GCON
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Each instance carries one row in its MNG properties, plus underscore properties that
''' Read_MAENGEL fills from joined tables. The data methods are instance methods that take the row
''' to work on as an argument, so callers can use any instance to read or write another one, as
''' Update_MAENGEL does with a fresh New MAENGEL.
''' </summary>
Public Class MAENGEL
    ''' <summary>
    ''' Deletes the main row first and returns False if that command fails, so a failed main delete
    ''' leaves the counter and the dependent rows untouched. The results of the dependent deletes
    ''' that follow are not checked, and the method returns True once it has run through all of
    ''' them.
    ''' </summary>
    Public Function Delete_MAENGEL(ByVal mMAENGEL As MAENGEL) As Boolean

        Dim mySQL As String
        Dim myCmd As OleDb.OleDbCommand

        ' The new instance only serves as something to call Read_CODE_POS on; the read result
        ' replaces it.
        Dim myCodePos As New CODE_POS

        ' Any runtime error from here on jumps to the handler at the end, which shows a message
        ' box and returns False.
        On Error GoTo Err_Delete_MAENGEL

        ' An id of 0 stands for a row that was never stored; Exit Function leaves the Boolean
        ' result at its default False and touches no table.
        If mMAENGEL.MNGid = 0 Then Exit Function

        ' The id is a Long and goes into the statement unquoted, so this delete and the dependent
        ' ones need no parameters.
        mySQL = "DELETE FROM MAENGEL WHERE MNGid = " & mMAENGEL.MNGid
        myCmd = New OleDb.OleDbCommand(mySQL, gCnn)
        ' Only this first delete can stop the method early; the later OleCommand calls ignore its
        ' result.
        If Not syFunktionen.OleCommand(myCmd, "MAENGEL") Then Return False

        ' **** Pos nur löschen wenn auto++ *************************************************************************
        If PARMNG.x2 <> "J" Then
            ' The counter row is found by the keys NUMBERS and MNG; when the read yields Nothing,
            ' the next check skips the whole counter step.
            myCodePos = myCodePos.Read_CODE_POS("NUMBERS", "MNG")
            If Not myCodePos Is Nothing Then
                ' The counter is stepped back only when the deleted id equals its current value.
                ' With CTPnum1 = 57, deleting id 57 sets it to 56 and stores it, while deleting id
                ' 55 leaves it at 57.
                If myCodePos.CTPnum1 = mMAENGEL.MNGid Then
                    myCodePos.CTPnum1 -= 1
                    myCodePos.Update_CODE_POS(myCodePos)
                End If
            End If
        End If

        ' Rows in MAENGEL_AD carry the defect id in MNAid.
        mySQL = "DELETE FROM MAENGEL_AD WHERE MNAid = " & mMAENGEL.MNGid
        myCmd = New OleDb.OleDbCommand(mySQL, gCnn)
        syFunktionen.OleCommand(myCmd, "MAENGEL_AD")

        ' Rows in WIEDERVORLAGE point back to the defect through TMNmngid.
        mySQL = "DELETE FROM WIEDERVORLAGE WHERE TMNmngid = " & mMAENGEL.MNGid
        myCmd = New OleDb.OleDbCommand(mySQL, gCnn)
        syFunktionen.OleCommand(myCmd, "WIEDERVORLAGE")

        ' The linked business case is deleted only when the defect references one, meaning
        ' MNGgfnummer is above 0. The second argument is passed as 0.
        If mMAENGEL.MNGgfnummer > 0 Then
            Geschäftsfall_löschen(mMAENGEL.MNGgfnummer, 0)
        End If
        ' The link rows in GFALL_MG are deleted by the defect id whether or not a business case
        ' number was set.
        mySQL = "DELETE FROM GFALL_MG WHERE GFMmangelid = " & mMAENGEL.MNGid
        myCmd = New OleDb.OleDbCommand(mySQL, gCnn)
        syFunktionen.OleCommand(myCmd, "GFALL_MG")

        ' Document links are removed through Delete_ALL, given a table name and a WHERE fragment.
        ' After that, the MNGformblatt number is passed to syStore_löschen unconditionally, also
        ' when it is 0.
        Delete_ALL("DOK_MNG", "DMGmngid = " & mMAENGEL.MNGid)
        syStore_löschen(mMAENGEL.MNGformblatt)

        Return True

' Errors raised after the first delete arrive here too. By then the main row is already gone, yet
' the caller receives False.
Err_Delete_MAENGEL:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_MAENGEL")
        Return False
    End Function

    ''' <summary>
    ''' Rewrites every column of the row with this MNGid. It first re-reads the stored row so that
    ''' CheckAEDA can compare the stored change stamp with the one the caller's object carries, and
    ''' when that check fails nothing is written. The change stamp and user are set to Now and
    ''' gWinUser; the creation date and user are written back from the object.
    ''' </summary>
    Public Function Update_MAENGEL(ByVal mMAENGEL As MAENGEL) As Boolean

        ' The new instance only serves as something to call Read_MAENGEL on; the read result
        ' replaces it.
        Dim myMAENGEL As New MAENGEL
        Dim mySQL As String
        Dim myCmd As OleDb.OleDbCommand

        On Error GoTo Err_Update_MAENGEL

        ' If the row no longer exists, Read_MAENGEL returns Nothing. Reading its field on the next
        ' line then raises an error, which lands in the handler and yields False.
        myMAENGEL = myMAENGEL.Read_MAENGEL(mMAENGEL.MNGid)
        ' The private field mMNGaeda of the re-read copy can be accessed here because both objects
        ' are MAENGEL instances. A failed check returns False before any SQL is built.
        If Not syFunktionen.CheckAEDA(myMAENGEL.mMNGaeda, mMAENGEL.MNGaeda) Then Return False

        ' Normalises the deletion flag to exactly "*" or one space. Nothing, "" and "X" all become
        ' " ", because in VB Nothing compares as an empty string.
        If mMAENGEL.MNGloek <> "*" Then mMAENGEL.MNGloek = " "

        ' Replace_Az changes the caller's object in place, so the fields bound below already carry
        ' apostrophes instead of double quotes. Its return value is not needed.
        Replace_Az(mMAENGEL)

        ' Text columns appear as ? and are bound by position below. Numbers and dates are written
        ' between gAZ delimiters, and MNGerledigt, MNGgutachten and MNGkdbrief are written bare as
        ' the Integer form of a Boolean, -1 or 0. Any ? added, removed or moved here needs the
        ' same change in the AddTextParams list.
        mySQL = "UPDATE MAENGEL set MNGid = " & gAZ & mMAENGEL.MNGid & gAZ & ", " &
            "MNGprojektnr = " & gAZ & mMAENGEL.MNGprojektnr & gAZ & ", " &
            "MNGeinheitennr = ?, " &
            "MNGwvnr = " & gAZ & mMAENGEL.MNGwvnr & gAZ & ", " &
            "MNGadnrWV = " & gAZ & mMAENGEL.MNGadnrWV & gAZ & ", " &
            "MNGadnrEH = " & gAZ & mMAENGEL.MNGadnrEH & gAZ & ", " &
            "MNGadnr2EH = " & gAZ & mMAENGEL.MNGadnr2EH & gAZ & ", " &
            "MNGadnr = " & gAZ & mMAENGEL.MNGadnr & gAZ & ", " &
            "MNGmangelart = ?, " &
            "MNGbeschreibung = ?, " &
            "MNGfestgest_am = " & gAZ & mMAENGEL.MNGfestgest_am & gAZ & ", " &
            "MNGfestgest_von = ?, " &
            "MNGgemeldet_am = " & gAZ & mMAENGEL.MNGgemeldet_am & gAZ & ", " &
            "MNGgemeldet_von = ?, " &
            "MNGabnahmedatum = " & gAZ & mMAENGEL.MNGabnahmedatum & gAZ & ", " &
            "MNGabnahme_von = ?, " &
            "MNGfaellig = " & gAZ & mMAENGEL.MNGfaellig & gAZ & ", " &
            "MNGfaellig1 = " & gAZ & mMAENGEL.MNGfaellig1 & gAZ & ", " &
            "MNGweiterl_am = " & gAZ & mMAENGEL.MNGweiterl_am & gAZ & ", " &
            "MNGweiterl_an = ?, " &
            "MNGerledigt = " & mMAENGEL.MNGerledigt & ", " &
            "MNGkurztext = ?, " &
            "MNGweiterv = ?, " &
            "MNGabrechnung = ?, " &
            "MNGgfnummer = " & gAZ & mMAENGEL.MNGgfnummer & gAZ & ", " &
            "MNGgfnrpos = " & gAZ & mMAENGEL.MNGgfnrpos & gAZ & ", " &
            "MNGzustaendig = ?, " &
            "MNGmailto = ?, " &
            "MNGadnrERL = " & gAZ & mMAENGEL.MNGadnrERL & gAZ & ", " &
            "MNGversnr = ?, " &
            "MNGzustbereich = ?, " &
            "MNGgutachten = " & mMAENGEL.MNGgutachten & ", " &
            "MNGschaden = " & gAZ & StrFld(mMAENGEL.MNGschaden) & gAZ & ", " &
            "MNGweitere = ?, " &
            "MNGarchiviert = ?, " &
            "MNGkdbrief = " & mMAENGEL.MNGkdbrief & ", " &
            "MNGlage = ?, " &
            "MNGgeschoss = ?, " &
            "MNGraum = ?, " &
            "MNGarbeiten = ?, " &
            "MNGfd1 = " & gAZ & mMAENGEL.MNGfd1 & gAZ & ", " &
            "MNGfd2 = " & gAZ & mMAENGEL.MNGfd2 & gAZ & ", " &
            "MNGfd3 = " & gAZ & mMAENGEL.MNGfd3 & gAZ & ", " &
            "MNGfd4 = " & gAZ & mMAENGEL.MNGfd4 & gAZ & ", " &
            "MNGfd5 = " & gAZ & mMAENGEL.MNGfd5 & gAZ & ", " &
            "MNGfd6 = " & gAZ & mMAENGEL.MNGfd6 & gAZ & ", " &
            "MNGfd7 = " & gAZ & mMAENGEL.MNGfd7 & gAZ & ", " &
            "MNGfd8 = " & gAZ & mMAENGEL.MNGfd8 & gAZ & ", " &
            "MNGfu1 = ?, " &
            "MNGfu2 = ?, " &
            "MNGfu3 = ?, " &
            "MNGfu4 = ?, " &
            "MNGfu5 = ?, " &
            "MNGfu6 = ?, " &
            "MNGfu7 = ?, " &
            "MNGfa7 = ?, " &
            "MNGfu8 = ?, " &
            "MNGfr1 = " & gAZ & mMAENGEL.MNGfr1 & gAZ & ", " &
            "MNGfr2 = " & gAZ & mMAENGEL.MNGfr2 & gAZ & ", " &
            "MNGgwl = " & gAZ & mMAENGEL.MNGgwl & gAZ & ", " &
            "MNGgewgruppe = ?, " &
            "MNGgewerknr = ?, " &
            "MNGformblatt = " & gAZ & mMAENGEL.MNGformblatt & gAZ & ", " &
            "MNGbesicht = " & gAZ & mMAENGEL.MNGbesicht & gAZ & ", " &
            "MNGvsfall = " & gAZ & mMAENGEL.MNGvsfall & gAZ & ", " &
            "MNGvsdat = " & gAZ & mMAENGEL.MNGvsdat & gAZ & ", " &
            "MNGvsan = ?, " &
            "MNGvszust = ?, " &
            "MNGvsfreidat = " & gAZ & mMAENGEL.MNGvsfreidat & gAZ & ", " &
            "MNGvsfreivon = ?, " &
            "MNGvssbh= " & gAZ & StrFld(mMAENGEL.MNGvssbh) & gAZ & ", " &
            "MNGvsabger = " & gAZ & mMAENGEL.MNGvsabger & gAZ & ", " &
            "MNGvserst = " & gAZ & StrFld(mMAENGEL.MNGvserst) & gAZ & ", " &
            "MNGvserstam = " & gAZ & mMAENGEL.MNGvserstam & gAZ & ", " &
            "MNGvstext = ?, " &
            "MNGloek = ?, " &
            "MNGaeda = " & gAZ & Now() & gAZ & ", " &
            "MNGaeuser = " & gAZ & gWinUser & gAZ & ", " &
            "MNGerda = " & gAZ & mMAENGEL.MNGerda & gAZ & ", " &
            "MNGeruser = ?" &
            "  WHERE MNGid = " & mMAENGEL.MNGid

        ' Built on the shared connection gCnn; OleCommand runs it and reports success as a
        ' Boolean.
        myCmd = New OleDb.OleDbCommand(mySQL, gCnn)
        ' OleDb binds parameters in the order they are added, not by name. This list mirrors the
        ' 37 markers above one by one, from MNGeinheitennr to MNGeruser, with MNGweiterl_an
        ' between MNGabnahme_von and MNGkurztext; in Insert_MAENGEL it comes after MNGarchiviert
        ' instead.
        AddTextParams(myCmd, mMAENGEL.MNGeinheitennr, mMAENGEL.MNGmangelart, mMAENGEL.MNGbeschreibung,
                      mMAENGEL.MNGfestgest_von, mMAENGEL.MNGgemeldet_von, mMAENGEL.MNGabnahme_von,
                      mMAENGEL.MNGweiterl_an, mMAENGEL.MNGkurztext, mMAENGEL.MNGweiterv, mMAENGEL.MNGabrechnung,
                      mMAENGEL.MNGzustaendig, mMAENGEL.MNGmailto, mMAENGEL.MNGversnr, mMAENGEL.MNGzustbereich,
                      mMAENGEL.MNGweitere, mMAENGEL.MNGarchiviert, mMAENGEL.MNGlage, mMAENGEL.MNGgeschoss,
                      mMAENGEL.MNGraum, mMAENGEL.MNGarbeiten,
                      mMAENGEL.MNGfu1, mMAENGEL.MNGfu2, mMAENGEL.MNGfu3, mMAENGEL.MNGfu4, mMAENGEL.MNGfu5,
                      mMAENGEL.MNGfu6, mMAENGEL.MNGfu7, mMAENGEL.MNGfa7, mMAENGEL.MNGfu8,
                      mMAENGEL.MNGgewgruppe, mMAENGEL.MNGgewerknr, mMAENGEL.MNGvsan, mMAENGEL.MNGvszust,
                      mMAENGEL.MNGvsfreivon, mMAENGEL.MNGvstext, mMAENGEL.MNGloek, mMAENGEL.MNGeruser)
        ' A False from OleCommand is passed on to the caller unchanged.
        If Not syFunktionen.OleCommand(myCmd, "MAENGEL") Then Return False

        Return True

' Also reached when the re-read row was Nothing; Read_MAENGEL has already shown its own message in
' its error case.
Err_Update_MAENGEL:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MAENGEL")
        Return False
    End Function

    ''' <summary>
    ''' Writes only the business case number and position. It neither checks nor updates MNGaeda and
    ''' MNGaeuser, and it runs no Replace_Az because only numbers are written.
    ''' </summary>
    Public Function Update_MAENGEL_GF(ByVal mMAENGEL As MAENGEL) As Boolean

        Dim myMAENGEL As New MAENGEL
        Dim mySQL As String
        Dim myCmd As OleDb.OleDbCommand

        On Error GoTo Err_Update_MAENGEL_GF

        ' Both numbers are placed between gAZ and the id goes bare into WHERE, so the command has
        ' no parameters.
        mySQL = "UPDATE MAENGEL set MNGgfnummer = " & gAZ & mMAENGEL.MNGgfnummer & gAZ & ", " &
                "MNGgfnrpos = " & gAZ & mMAENGEL.MNGgfnrpos & gAZ &
                " WHERE MNGid = " & mMAENGEL.MNGid

        myCmd = New OleDb.OleDbCommand(mySQL, gCnn)
        If Not syFunktionen.OleCommand(myCmd, "MAENGEL") Then Return False

        Return True

Err_Update_MAENGEL_GF:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MAENGEL_GF")
        Return False
    End Function

    ''' <summary>
    ''' Writes the fd, fu, fa7, fr and gwl columns, MNGzustbereich, the acceptance date and user,
    ''' MNGerledigt and MNGarchiviert, and stamps MNGaeda and MNGaeuser. Unlike Update_MAENGEL it
    ''' does not call CheckAEDA, so it overwrites these columns whatever stamp is stored.
    ''' </summary>
    Public Function Update_MAENGEL_md(ByVal mMAENGEL As MAENGEL) As Boolean

        Dim myMAENGEL As New MAENGEL
        Dim mySQL As String
        Dim myCmd As OleDb.OleDbCommand

        On Error GoTo Err_Update_MAENGEL_md

        ' Replace_Az cleans all of its fields on the object, including ones this statement does
        ' not write, and the caller sees those changes as well.
        Replace_Az(mMAENGEL)

        mySQL = "UPDATE MAENGEL set " &
                "MNGfd1 = " & gAZ & mMAENGEL.MNGfd1 & gAZ & ", " &
                "MNGfd2 = " & gAZ & mMAENGEL.MNGfd2 & gAZ & ", " &
                "MNGfd3 = " & gAZ & mMAENGEL.MNGfd3 & gAZ & ", " &
                "MNGfd4 = " & gAZ & mMAENGEL.MNGfd4 & gAZ & ", " &
                "MNGfd5 = " & gAZ & mMAENGEL.MNGfd5 & gAZ & ", " &
                "MNGfd6 = " & gAZ & mMAENGEL.MNGfd6 & gAZ & ", " &
                "MNGfd7 = " & gAZ & mMAENGEL.MNGfd7 & gAZ & ", " &
                "MNGfd8 = " & gAZ & mMAENGEL.MNGfd8 & gAZ & ", " &
                "MNGfu1 = ?, " &
                "MNGfu2 = ?, " &
                "MNGfu3 = ?, " &
                "MNGfu4 = ?, " &
                "MNGfu5 = ?, " &
                "MNGfu6 = ?, " &
                "MNGfu7 = ?, " &
                "MNGfa7 = ?, " &
                "MNGfu8 = ?, " &
                "MNGgwl = " & gAZ & mMAENGEL.MNGgwl & gAZ & ", " &
                "MNGfr1 = " & gAZ & mMAENGEL.MNGfr1 & gAZ & ", " &
                "MNGfr2 = " & gAZ & mMAENGEL.MNGfr2 & gAZ & ", " &
                "MNGzustbereich = ?, " &
                "MNGabnahmedatum = " & gAZ & mMAENGEL.MNGabnahmedatum & gAZ & ", " &
                "MNGabnahme_von = ?, " &
                "MNGerledigt = " & mMAENGEL.MNGerledigt & ", " &
                "MNGaeda = " & gAZ & Now() & gAZ & ", " &
                "MNGaeuser = " & gAZ & gWinUser & gAZ & ", " &
                "MNGarchiviert = ?" &
                " WHERE MNGid = " & mMAENGEL.MNGid

        myCmd = New OleDb.OleDbCommand(mySQL, gCnn)
        ' Twelve values in marker order: fu1 to fu7, fa7, fu8, then MNGzustbereich, MNGabnahme_von
        ' and MNGarchiviert. The last one belongs to the marker just before WHERE.
        AddTextParams(myCmd, mMAENGEL.MNGfu1, mMAENGEL.MNGfu2, mMAENGEL.MNGfu3, mMAENGEL.MNGfu4,
                      mMAENGEL.MNGfu5, mMAENGEL.MNGfu6, mMAENGEL.MNGfu7, mMAENGEL.MNGfa7, mMAENGEL.MNGfu8,
                      mMAENGEL.MNGzustbereich, mMAENGEL.MNGabnahme_von, mMAENGEL.MNGarchiviert)
        If Not syFunktionen.OleCommand(myCmd, "MAENGEL") Then Return False

        Return True

Err_Update_MAENGEL_md:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MAENGEL_md")
        Return False
    End Function

    ''' <summary>
    ''' Changes only MNGarchiviert, bound as one parameter, without touching the change stamp. Its
    ''' text does not pass through Replace_Az.
    ''' </summary>
    Public Function Update_MAENGEL_Status(ByVal mMAENGEL As MAENGEL) As Boolean

        Dim myMAENGEL As New MAENGEL
        Dim mySQL As String
        Dim myCmd As OleDb.OleDbCommand

        On Error GoTo Err_Update_MAENGEL_Status

        mySQL = "UPDATE MAENGEL set " &
                "MNGarchiviert = ?" &
                " WHERE MNGid = " & mMAENGEL.MNGid

        myCmd = New OleDb.OleDbCommand(mySQL, gCnn)
        ' A Nothing value is stored as an empty string, because AddTextParams substitutes
        ' String.Empty.
        AddTextParams(myCmd, mMAENGEL.MNGarchiviert)
        If Not syFunktionen.OleCommand(myCmd, "MAENGEL") Then Return False

        Return True

Err_Update_MAENGEL_Status:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MAENGEL_Status")
        Return False
    End Function

    ''' <summary>
    ''' Writes the form sheet number alone, placed between gAZ, with no parameter and no change
    ''' stamp.
    ''' </summary>
    Public Function Update_MAENGEL_formblatt(ByVal mMAENGEL As MAENGEL) As Boolean

        Dim mySQL As String
        Dim myCmd As OleDb.OleDbCommand

        On Error GoTo Err_Update_MAENGEL_formblatt

        mySQL = "UPDATE MAENGEL set " &
                "MNGformblatt = " & gAZ & mMAENGEL.MNGformblatt & gAZ &
                " WHERE MNGid = " & mMAENGEL.MNGid

        myCmd = New OleDb.OleDbCommand(mySQL, gCnn)
        If Not syFunktionen.OleCommand(myCmd, "MAENGEL") Then Return False
        Return True

Err_Update_MAENGEL_formblatt:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MAENGEL_formblatt")
        Return False
    End Function

    ''' <summary>
    ''' Sets MNGmailto to the current date and time as text. Only MNGid is taken from the argument;
    ''' the MNGmailto value the object holds is not used.
    ''' </summary>
    Public Function Update_MAENGEL_mailto(ByVal mMAENGEL As MAENGEL) As Boolean

        Dim myMAENGEL As New MAENGEL
        Dim mySQL As String
        Dim myCmd As OleDb.OleDbCommand

        On Error GoTo Err_Update_MAENGEL_mailto

        mySQL = "UPDATE MAENGEL set " &
                "MNGmailto = " & gAZ & Now.ToString & gAZ &
                " WHERE MNGid = " & mMAENGEL.MNGid

        myCmd = New OleDb.OleDbCommand(mySQL, gCnn)
        If Not syFunktionen.OleCommand(myCmd, "MAENGEL") Then Return False

        Return True

Err_Update_MAENGEL_mailto:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update MAENGEL_mailto")
        Return False
    End Function

    ''' <summary>
    ''' Adds a new row under the MNGid the caller supplies; no id is generated here. Both the
    ''' creation stamp and the change stamp get Now and gWinUser, so the object's MNGerda,
    ''' MNGeruser, MNGaeda and MNGaeuser are not written.
    ''' </summary>
    Public Function Insert_MAENGEL(ByVal mMAENGEL As MAENGEL) As Boolean

        Dim mySQL As String
        Dim myCmd As OleDb.OleDbCommand

        On Error GoTo Err_Insert_MAENGEL

        ' The same flag normalisation as in Update_MAENGEL, so a new object with no flag is
        ' inserted with " ".
        If mMAENGEL.MNGloek <> "*" Then mMAENGEL.MNGloek = " "

        Replace_Az(mMAENGEL)


        ' The column list and the VALUES list run in parallel. Text columns get ? and are bound in
        ' the order their columns appear here, which differs from Update_MAENGEL: MNGfaellig1,
        ' MNGweiterl_am and MNGweiterl_an follow MNGkdbrief. Dates and numbers are placed between
        ' gAZ, and the three flags go in bare as -1 or 0.
        mySQL = "INSERT INTO MAENGEL (MNGid, MNGprojektnr, MNGeinheitennr, MNGwvnr, MNGadnrWV, MNGadnrEH, MNGadnr2EH, " &
                "MNGadnr, MNGmangelart, MNGbeschreibung, MNGfestgest_am, MNGfestgest_von, MNGgemeldet_am, MNGgemeldet_von, " &
                "MNGabnahmedatum, MNGabnahme_von, MNGfaellig, MNGerledigt, MNGkurztext, MNGweiterv, MNGabrechnung, MNGgfnummer, " &
                "MNGgfnrpos, MNGzustaendig, MNGmailto, MNGadnrERL, MNGversnr, MNGzustbereich, MNGgutachten, MNGschaden, " &
                "MNGweitere, MNGarchiviert, MNGkdbrief, MNGfaellig1, MNGweiterl_am, MNGweiterl_an, MNGlage, MNGgeschoss, " &
                "MNGraum, MNGarbeiten, MNGfd1, MNGfd2, MNGfd3, MNGfd4, MNGfd5, MNGfd6, MNGfd7, MNGfd8, MNGfu1, MNGfu2, MNGfu3, " &
                "MNGfu4, MNGfu5, MNGfu6, MNGfu7, MNGfa7, MNGfu8, MNGfr1, MNGfr2, MNGgwl, MNGgewgruppe, MNGgewerknr, " &
                "MNGformblatt, MNGbesicht, MNGvsfall, MNGvsdat, MNGvsan, MNGvszust, MNGvsfreidat, MNGvsfreivon, " &
                "MNGvssbh, MNGvsabger, MNGvserst, MNGvserstam, MNGvstext, " &
                "MNGloek, MNGaeda, MNGaeuser, MNGerda, MNGeruser) " &
                "VALUES (" & gAZ & mMAENGEL.MNGid & gAZ & ", " & gAZ & mMAENGEL.MNGprojektnr & gAZ & ", ?, " &
                gAZ & mMAENGEL.MNGwvnr & gAZ & ", " & gAZ & mMAENGEL.MNGadnrWV & gAZ & ", " & gAZ & mMAENGEL.MNGadnrEH & gAZ & ", " &
                gAZ & mMAENGEL.MNGadnr2EH & gAZ & ", " & gAZ & mMAENGEL.MNGadnr & gAZ & ", ?, " &
                "?, " & gAZ & mMAENGEL.MNGfestgest_am & gAZ & ", ?, " &
                gAZ & mMAENGEL.MNGgemeldet_am & gAZ & ", ?, " &
                gAZ & mMAENGEL.MNGabnahmedatum & gAZ & ", ?, " &
                gAZ & mMAENGEL.MNGfaellig & gAZ & ", " &
                mMAENGEL.MNGerledigt & ", " &
                "?, ?, ?, " &
                gAZ & mMAENGEL.MNGgfnummer & gAZ & ", " & gAZ & mMAENGEL.MNGgfnrpos & gAZ & ", ?, " &
                "?, " & gAZ & mMAENGEL.MNGadnrERL & gAZ & ", ?, ?, " &
                mMAENGEL.MNGgutachten & ", " & gAZ & StrFld(mMAENGEL.MNGschaden) & gAZ & ", " &
                "?, ?, " &
                mMAENGEL.MNGkdbrief & ", " &
                gAZ & mMAENGEL.MNGfaellig1 & gAZ & ", " & gAZ & mMAENGEL.MNGweiterl_am & gAZ & ", ?, " &
                "?, ?, " &
                "?, ?, " &
                gAZ & mMAENGEL.MNGfd1 & gAZ & ", " & gAZ & mMAENGEL.MNGfd2 & gAZ & ", " & gAZ & mMAENGEL.MNGfd3 & gAZ & ", " & gAZ & mMAENGEL.MNGfd4 & gAZ & ", " & gAZ & mMAENGEL.MNGfd5 & gAZ & ", " &
                gAZ & mMAENGEL.MNGfd6 & gAZ & ", " & gAZ & mMAENGEL.MNGfd7 & gAZ & ", " & gAZ & mMAENGEL.MNGfd8 & gAZ & ", " &
                "?, ?, ?, ?, " &
                "?, ?, ?, ?, ?, " &
                gAZ & mMAENGEL.MNGfr1 & gAZ & ", " & gAZ & mMAENGEL.MNGfr2 & gAZ & ", " & gAZ & mMAENGEL.MNGgwl & gAZ & ", " &
                "?, ?, " & gAZ & mMAENGEL.MNGformblatt & gAZ & ", " &
                gAZ & mMAENGEL.MNGbesicht & gAZ & ", " & gAZ & mMAENGEL.MNGvsfall & gAZ & ", " & gAZ & mMAENGEL.MNGvsdat & gAZ & ", " &
                "?, ?, " & gAZ & mMAENGEL.MNGvsfreidat & gAZ & ", " &
                "?, " & gAZ & StrFld(mMAENGEL.MNGvssbh) & gAZ & ", " & gAZ & mMAENGEL.MNGvsabger & gAZ & ", " &
                gAZ & StrFld(mMAENGEL.MNGvserst) & gAZ & ", " & gAZ & mMAENGEL.MNGvserstam & gAZ & ", ?, " &
                "?, " & gAZ & Now() & gAZ & ", " & gAZ & gWinUser & gAZ & ", " & gAZ & Now() & gAZ & ", " & gAZ & gWinUser & gAZ & ")"

        ' The command runs on gCnn like the update; a duplicate id surfaces as a runtime error and
        ' goes to the handler.
        myCmd = New OleDb.OleDbCommand(mySQL, gCnn)
        ' There are 36 values, one for each ? in VALUES from left to right, ending with MNGvstext
        ' and MNGloek. MNGeruser is absent because the creation user is written as gWinUser.
        AddTextParams(myCmd, mMAENGEL.MNGeinheitennr, mMAENGEL.MNGmangelart, mMAENGEL.MNGbeschreibung,
                      mMAENGEL.MNGfestgest_von, mMAENGEL.MNGgemeldet_von, mMAENGEL.MNGabnahme_von,
                      mMAENGEL.MNGkurztext, mMAENGEL.MNGweiterv, mMAENGEL.MNGabrechnung,
                      mMAENGEL.MNGzustaendig, mMAENGEL.MNGmailto, mMAENGEL.MNGversnr, mMAENGEL.MNGzustbereich,
                      mMAENGEL.MNGweitere, mMAENGEL.MNGarchiviert, mMAENGEL.MNGweiterl_an,
                      mMAENGEL.MNGlage, mMAENGEL.MNGgeschoss, mMAENGEL.MNGraum, mMAENGEL.MNGarbeiten,
                      mMAENGEL.MNGfu1, mMAENGEL.MNGfu2, mMAENGEL.MNGfu3, mMAENGEL.MNGfu4, mMAENGEL.MNGfu5,
                      mMAENGEL.MNGfu6, mMAENGEL.MNGfu7, mMAENGEL.MNGfa7, mMAENGEL.MNGfu8,
                      mMAENGEL.MNGgewgruppe, mMAENGEL.MNGgewerknr, mMAENGEL.MNGvsan, mMAENGEL.MNGvszust,
                      mMAENGEL.MNGvsfreivon, mMAENGEL.MNGvstext, mMAENGEL.MNGloek)
        ' A False from OleCommand is returned as it stands.
        If Not syFunktionen.OleCommand(myCmd, "MAENGEL") Then Return False

        Return True

Err_Insert_MAENGEL:
        ' DupKeyError judges the error text, and a match gets a message saying a row with this key
        ' already exists, i.e. the MNGid is taken. Any other error shows its number and
        ' description, and both paths return False.
        If syFunktionen.DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert MAENGEL")
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert MAENGEL")
        Return False
    End Function

    ''' <summary>
    ''' Returns a filled MAENGEL for the id, or Nothing when no row matches or an error occurs, so
    ''' callers must test for Nothing. Besides the MAENGEL columns, it fetches the trade
    ''' description, four project fields and the ADsube text of five addresses. It uses LEFT JOINs,
    ''' which keep the defect row even when a referenced row is missing.
    ''' </summary>
    Public Function Read_MAENGEL(ByVal nMNGid As Long) As MAENGEL

        Dim myCmd As OleDb.OleDbCommand
        Dim myRead As OleDb.OleDbDataReader
        Dim mySQL As String
        ' Starts as a fresh object that the mapping below fills; it is replaced by Nothing when no
        ' row is found.
        Dim myMAENGEL As New MAENGEL

        On Error GoTo Err_Read_MAENGEL

        ' When gDBsql is "S" the first statement is used, and any other value takes the second.
        ' Both return the same column names, so the mapping below serves both.
        If gDBsql = "S" Then
            ' Here GEWbaulos='' is part of the join condition. A trade whose GEWbaulos is null
            ' therefore does not match, and GEWbezeichnung comes back null while the defect row is
            ' still returned. The five ADRESSE joins give AD1sube to AD5sube in the order
            ' MNGadnrWV, MNGadnrEH, MNGadnr2EH, MNGadnrERL, MNGadnr.
            mySQL = "SELECT " & gSQLlimit & " MAENGEL.*,  GEWERKE.GEWbezeichnung,  " &
                "PROJEKT.PJname, PROJEKT.PJkurzzeichen , PROJEKT.PJbereich, PROJEKT.PJland,  " &
                "ADRESSE.ADsube as AD1sube, ADRESSE2.ADsube as AD2sube, " &
                "ADRESSE3.ADsube as AD3sube, ADRESSE4.ADsube as AD4sube, ADRESSE5.ADsube as AD5sube   FROM " &
                "((((((MAENGEL LEFT JOIN ADRESSE ON MAENGEL.MNGadnrWV = ADRESSE.ADadnr) LEFT JOIN GEWERKE on " &
                "MAENGEL.MNGprojektnr = GEWERKE.GEWprojektnr And MAENGEL.MNGgewgruppe = GEWERKE.GEWgewgruppe And " &
                "MAENGEL.MNGgewerknr = GEWERKE.GEWgewerknr And GEWERKE.GEWbaulos='') LEFT JOIN PROJEKT on " &
                "MAENGEL.MNGprojektnr = PROJEKT.PJprojektnr) LEFT JOIN ADRESSE as ADRESSE2 on " &
                "MAENGEL.MNGadnrEH = ADRESSE2.ADadnr) LEFT JOIN ADRESSE as ADRESSE3 on " &
                "MAENGEL.MNGadnr2EH = ADRESSE3.ADadnr) LEFT JOIN ADRESSE as ADRESSE4 on " &
                "MAENGEL.MNGadnrERL = ADRESSE4.ADadnr) LEFT JOIN ADRESSE as ADRESSE5 on " &
                "MAENGEL.MNGadnr = ADRESSE5.ADadnr " &
                "WHERE MNGid = " & nMNGid
        Else
            ' In this branch the GEWbaulos test filters the trades in a subquery before the join.
            ' The defect row is therefore always returned, and GEWbezeichnung stays empty when no
            ' trade with an empty or null GEWbaulos matches.
            mySQL = "SELECT " & gSQLlimit & " MAENGEL.*,  GEWERKE.GEWbezeichnung,  " &
                "PROJEKT.PJname, PROJEKT.PJkurzzeichen , PROJEKT.PJbereich, PROJEKT.PJland,  " &
                "ADRESSE.ADsube as AD1sube, ADRESSE2.ADsube as AD2sube, " &
                "ADRESSE3.ADsube as AD3sube, ADRESSE4.ADsube as AD4sube, ADRESSE5.ADsube as AD5sube   FROM " &
                "((((((MAENGEL LEFT JOIN ADRESSE ON MAENGEL.MNGadnrWV = ADRESSE.ADadnr) LEFT JOIN " &
                "(SELECT * FROM GEWERKE WHERE GEWbaulos='' or GEWbaulos is null) AS GEWERKE on " &
                "MAENGEL.MNGprojektnr = GEWERKE.GEWprojektnr and MAENGEL.MNGgewgruppe = GEWERKE.GEWgewgruppe and " &
                "MAENGEL.MNGgewerknr = GEWERKE.GEWgewerknr) LEFT JOIN PROJEKT on " &
                "MAENGEL.MNGprojektnr = PROJEKT.PJprojektnr) LEFT JOIN ADRESSE as ADRESSE2 on " &
                "MAENGEL.MNGadnrEH = ADRESSE2.ADadnr) LEFT JOIN ADRESSE as ADRESSE3 on " &
                "MAENGEL.MNGadnr2EH = ADRESSE3.ADadnr) LEFT JOIN ADRESSE as ADRESSE4 on " &
                "MAENGEL.MNGadnrERL = ADRESSE4.ADadnr) LEFT JOIN ADRESSE as ADRESSE5 on " &
                "MAENGEL.MNGadnr = ADRESSE5.ADadnr " &
                "WHERE MNGid = " & nMNGid
        End If

        ' No parameters are needed, because the Long id goes straight into WHERE.
        myCmd = New OleDb.OleDbCommand(mySQL, gCnn)
        myRead = myCmd.ExecuteReader
        ' Read moves to the first row, and only that row is mapped; a second row with the same id
        ' would be ignored.
        myRead.Read()

        ' HasRows tells an empty result apart. Without it, the Item calls below would raise an
        ' error on a reader positioned past the end.
        If myRead.HasRows Then
            ' Each column goes through CheckDBNull with a type tag matching the target property:
            ' gcLng for ids and numbers, StrTyp for text, DatTyp for dates, BoolTyp for flags and
            ' CurTyp for amounts.
            myMAENGEL.MNGid = syFunktionen.CheckDBNull(myRead.Item("MNGid"), enumObjectType.gcLng)
            myMAENGEL.MNGprojektnr = syFunktionen.CheckDBNull(myRead.Item("MNGprojektnr"), enumObjectType.gcLng)
            myMAENGEL.MNGeinheitennr = syFunktionen.CheckDBNull(myRead.Item("MNGeinheitennr"), enumObjectType.StrTyp)
            myMAENGEL.MNGwvnr = syFunktionen.CheckDBNull(myRead.Item("MNGwvnr"), enumObjectType.gcLng)
            myMAENGEL.MNGadnrWV = syFunktionen.CheckDBNull(myRead.Item("MNGadnrWV"), enumObjectType.gcLng)
            myMAENGEL.MNGadnrEH = syFunktionen.CheckDBNull(myRead.Item("MNGadnrEH"), enumObjectType.gcLng)
            myMAENGEL.MNGadnr2EH = syFunktionen.CheckDBNull(myRead.Item("MNGadnr2EH"), enumObjectType.gcLng)
            myMAENGEL.MNGadnr = syFunktionen.CheckDBNull(myRead.Item("MNGadnr"), enumObjectType.gcLng)
            myMAENGEL.MNGmangelart = syFunktionen.CheckDBNull(myRead.Item("MNGmangelart"), enumObjectType.StrTyp)
            myMAENGEL.MNGbeschreibung = syFunktionen.CheckDBNull(myRead.Item("MNGbeschreibung"), enumObjectType.StrTyp)
            myMAENGEL.MNGfestgest_am = syFunktionen.CheckDBNull(myRead.Item("MNGfestgest_am"), enumObjectType.DatTyp)
            myMAENGEL.MNGfestgest_von = syFunktionen.CheckDBNull(myRead.Item("MNGfestgest_von"), enumObjectType.StrTyp)
            myMAENGEL.MNGgemeldet_am = syFunktionen.CheckDBNull(myRead.Item("MNGgemeldet_am"), enumObjectType.DatTyp)
            myMAENGEL.MNGgemeldet_von = syFunktionen.CheckDBNull(myRead.Item("MNGgemeldet_von"), enumObjectType.StrTyp)
            myMAENGEL.MNGabnahmedatum = syFunktionen.CheckDBNull(myRead.Item("MNGabnahmedatum"), enumObjectType.DatTyp)
            myMAENGEL.MNGabnahme_von = syFunktionen.CheckDBNull(myRead.Item("MNGabnahme_von"), enumObjectType.StrTyp)
            myMAENGEL.MNGfaellig = syFunktionen.CheckDBNull(myRead.Item("MNGfaellig"), enumObjectType.DatTyp)
            myMAENGEL.MNGfaellig1 = syFunktionen.CheckDBNull(myRead.Item("MNGfaellig1"), enumObjectType.DatTyp)
            ' The BoolTyp result lands in an Integer property backed by a Boolean, so a true value
            ' reads back as -1.
            myMAENGEL.MNGerledigt = syFunktionen.CheckDBNull(myRead.Item("MNGerledigt"), enumObjectType.BoolTyp)
            myMAENGEL.MNGkurztext = syFunktionen.CheckDBNull(myRead.Item("MNGkurztext"), enumObjectType.StrTyp)
            myMAENGEL.MNGweiterv = syFunktionen.CheckDBNull(myRead.Item("MNGweiterv"), enumObjectType.StrTyp)
            myMAENGEL.MNGabrechnung = syFunktionen.CheckDBNull(myRead.Item("MNGabrechnung"), enumObjectType.StrTyp)
            myMAENGEL.MNGgfnummer = syFunktionen.CheckDBNull(myRead.Item("MNGgfnummer"), enumObjectType.gcLng)
            myMAENGEL.MNGgfnrpos = syFunktionen.CheckDBNull(myRead.Item("MNGgfnrpos"), enumObjectType.gcLng)
            myMAENGEL.MNGzustaendig = syFunktionen.CheckDBNull(myRead.Item("MNGzustaendig"), enumObjectType.StrTyp)
            myMAENGEL.MNGmailto = syFunktionen.CheckDBNull(myRead.Item("MNGmailto"), enumObjectType.StrTyp)
            myMAENGEL.MNGadnrERL = syFunktionen.CheckDBNull(myRead.Item("MNGadnrERL"), enumObjectType.gcLng)
            myMAENGEL.MNGversnr = syFunktionen.CheckDBNull(myRead.Item("MNGversnr"), enumObjectType.StrTyp)
            myMAENGEL.MNGzustbereich = syFunktionen.CheckDBNull(myRead.Item("MNGzustbereich"), enumObjectType.StrTyp)
            myMAENGEL.MNGgutachten = syFunktionen.CheckDBNull(myRead.Item("MNGgutachten"), enumObjectType.BoolTyp)
            ' MNGschaden uses CurTyp, as do MNGvssbh and MNGvserst below, even though those two
            ' are Double properties.
            myMAENGEL.MNGschaden = syFunktionen.CheckDBNull(myRead.Item("MNGschaden"), enumObjectType.CurTyp)
            myMAENGEL.MNGweitere = syFunktionen.CheckDBNull(myRead.Item("MNGweitere"), enumObjectType.StrTyp)
            myMAENGEL.MNGarchiviert = syFunktionen.CheckDBNull(myRead.Item("MNGarchiviert"), enumObjectType.StrTyp)
            myMAENGEL.MNGkdbrief = syFunktionen.CheckDBNull(myRead.Item("MNGkdbrief"), enumObjectType.BoolTyp)
            myMAENGEL.MNGweiterl_am = syFunktionen.CheckDBNull(myRead.Item("MNGweiterl_am"), enumObjectType.DatTyp)
            myMAENGEL.MNGweiterl_an = syFunktionen.CheckDBNull(myRead.Item("MNGweiterl_an"), enumObjectType.StrTyp)
            myMAENGEL.MNGlage = syFunktionen.CheckDBNull(myRead.Item("MNGlage"), enumObjectType.StrTyp)
            myMAENGEL.MNGgeschoss = syFunktionen.CheckDBNull(myRead.Item("MNGgeschoss"), enumObjectType.StrTyp)
            myMAENGEL.MNGraum = syFunktionen.CheckDBNull(myRead.Item("MNGraum"), enumObjectType.StrTyp)
            myMAENGEL.MNGarbeiten = syFunktionen.CheckDBNull(myRead.Item("MNGarbeiten"), enumObjectType.StrTyp)
            myMAENGEL.MNGfd1 = syFunktionen.CheckDBNull(myRead.Item("MNGfd1"), enumObjectType.DatTyp)
            myMAENGEL.MNGfd2 = syFunktionen.CheckDBNull(myRead.Item("MNGfd2"), enumObjectType.DatTyp)
            myMAENGEL.MNGfd3 = syFunktionen.CheckDBNull(myRead.Item("MNGfd3"), enumObjectType.DatTyp)
            myMAENGEL.MNGfd4 = syFunktionen.CheckDBNull(myRead.Item("MNGfd4"), enumObjectType.DatTyp)
            myMAENGEL.MNGfd5 = syFunktionen.CheckDBNull(myRead.Item("MNGfd5"), enumObjectType.DatTyp)
            myMAENGEL.MNGfd6 = syFunktionen.CheckDBNull(myRead.Item("MNGfd6"), enumObjectType.DatTyp)
            myMAENGEL.MNGfd7 = syFunktionen.CheckDBNull(myRead.Item("MNGfd7"), enumObjectType.DatTyp)
            myMAENGEL.MNGfd8 = syFunktionen.CheckDBNull(myRead.Item("MNGfd8"), enumObjectType.DatTyp)
            myMAENGEL.MNGfu1 = syFunktionen.CheckDBNull(myRead.Item("MNGfu1"), enumObjectType.StrTyp)
            myMAENGEL.MNGfu2 = syFunktionen.CheckDBNull(myRead.Item("MNGfu2"), enumObjectType.StrTyp)
            myMAENGEL.MNGfu3 = syFunktionen.CheckDBNull(myRead.Item("MNGfu3"), enumObjectType.StrTyp)
            myMAENGEL.MNGfu4 = syFunktionen.CheckDBNull(myRead.Item("MNGfu4"), enumObjectType.StrTyp)
            myMAENGEL.MNGfu5 = syFunktionen.CheckDBNull(myRead.Item("MNGfu5"), enumObjectType.StrTyp)
            myMAENGEL.MNGfu6 = syFunktionen.CheckDBNull(myRead.Item("MNGfu6"), enumObjectType.StrTyp)
            myMAENGEL.MNGfu7 = syFunktionen.CheckDBNull(myRead.Item("MNGfu7"), enumObjectType.StrTyp)
            myMAENGEL.MNGfa7 = syFunktionen.CheckDBNull(myRead.Item("MNGfa7"), enumObjectType.StrTyp)
            myMAENGEL.MNGfu8 = syFunktionen.CheckDBNull(myRead.Item("MNGfu8"), enumObjectType.StrTyp)
            myMAENGEL.MNGfr1 = syFunktionen.CheckDBNull(myRead.Item("MNGfr1"), enumObjectType.DatTyp)
            myMAENGEL.MNGfr2 = syFunktionen.CheckDBNull(myRead.Item("MNGfr2"), enumObjectType.DatTyp)
            myMAENGEL.MNGgwl = syFunktionen.CheckDBNull(myRead.Item("MNGgwl"), enumObjectType.DatTyp)
            myMAENGEL.MNGgewgruppe = syFunktionen.CheckDBNull(myRead.Item("MNGgewgruppe"), enumObjectType.StrTyp)
            myMAENGEL.MNGgewerknr = syFunktionen.CheckDBNull(myRead.Item("MNGgewerknr"), enumObjectType.StrTyp)
            myMAENGEL.MNGformblatt = syFunktionen.CheckDBNull(myRead.Item("MNGformblatt"), enumObjectType.gcLng)
            myMAENGEL.MNGloek = syFunktionen.CheckDBNull(myRead.Item("MNGloek"), enumObjectType.StrTyp)
            myMAENGEL.MNGaeda = syFunktionen.CheckDBNull(myRead.Item("MNGaeda"), enumObjectType.DatTyp)
            myMAENGEL.MNGaeuser = syFunktionen.CheckDBNull(myRead.Item("MNGaeuser"), enumObjectType.StrTyp)
            myMAENGEL.MNGerda = syFunktionen.CheckDBNull(myRead.Item("MNGerda"), enumObjectType.DatTyp)
            myMAENGEL.MNGeruser = syFunktionen.CheckDBNull(myRead.Item("MNGeruser"), enumObjectType.StrTyp)
            ' MNGbesicht, MNGvsfall and MNGvsabger are Int32 properties but are read with the
            ' gcLng tag, like the Long fields.
            myMAENGEL.MNGbesicht = syFunktionen.CheckDBNull(myRead.Item("MNGbesicht"), enumObjectType.gcLng)
            myMAENGEL.MNGvsfall = syFunktionen.CheckDBNull(myRead.Item("MNGvsfall"), enumObjectType.gcLng)
            myMAENGEL.MNGvsdat = syFunktionen.CheckDBNull(myRead.Item("MNGvsdat"), enumObjectType.DatTyp)
            myMAENGEL.MNGvsan = syFunktionen.CheckDBNull(myRead.Item("MNGvsan"), enumObjectType.StrTyp)
            myMAENGEL.MNGvszust = syFunktionen.CheckDBNull(myRead.Item("MNGvszust"), enumObjectType.StrTyp)
            myMAENGEL.MNGvsfreidat = syFunktionen.CheckDBNull(myRead.Item("MNGvsfreidat"), enumObjectType.DatTyp)
            myMAENGEL.MNGvsfreivon = syFunktionen.CheckDBNull(myRead.Item("MNGvsfreivon"), enumObjectType.StrTyp)
            myMAENGEL.MNGvsabger = syFunktionen.CheckDBNull(myRead.Item("MNGvsabger"), enumObjectType.gcLng)
            myMAENGEL.MNGvssbh = syFunktionen.CheckDBNull(myRead.Item("MNGvssbh"), enumObjectType.CurTyp)
            myMAENGEL.MNGvserst = syFunktionen.CheckDBNull(myRead.Item("MNGvserst"), enumObjectType.CurTyp)
            myMAENGEL.MNGvserstam = syFunktionen.CheckDBNull(myRead.Item("MNGvserstam"), enumObjectType.DatTyp)
            myMAENGEL.MNGvstext = syFunktionen.CheckDBNull(myRead.Item("MNGvstext"), enumObjectType.StrTyp)

            ' The address texts map as follows: AD1 (MNGadnrWV) to _ADsubeU, AD2 (MNGadnrEH) to
            ' _ADsubeK1, AD3 (MNGadnr2EH) to _ADsubeK2, AD4 (MNGadnrERL) to _ADsubeN, and AD5
            ' (MNGadnr) to _ADsubeKO. Renaming a join alias in either statement means renaming it
            ' here too.
            myMAENGEL._ADsubeU = syFunktionen.CheckDBNull(myRead.Item("AD1sube"), enumObjectType.StrTyp)
            myMAENGEL._ADsubeK1 = syFunktionen.CheckDBNull(myRead.Item("AD2sube"), enumObjectType.StrTyp)
            myMAENGEL._ADsubeK2 = syFunktionen.CheckDBNull(myRead.Item("AD3sube"), enumObjectType.StrTyp)
            myMAENGEL._ADsubeN = syFunktionen.CheckDBNull(myRead.Item("AD4sube"), enumObjectType.StrTyp)
            myMAENGEL._ADsubeKO = syFunktionen.CheckDBNull(myRead.Item("AD5sube"), enumObjectType.StrTyp)
            myMAENGEL._PJname = syFunktionen.CheckDBNull(myRead.Item("PJname"), enumObjectType.StrTyp)
            myMAENGEL._PJkurzzeichen = syFunktionen.CheckDBNull(myRead.Item("PJkurzzeichen"), enumObjectType.StrTyp)
            myMAENGEL._PJbereich = syFunktionen.CheckDBNull(myRead.Item("PJbereich"), enumObjectType.StrTyp)
            myMAENGEL._PJland = syFunktionen.CheckDBNull(myRead.Item("PJland"), enumObjectType.StrTyp)
            ' GEWbezeichnung is the one joined trade column; whether it matches depends on the
            ' GEWbaulos rule of the branch taken.
            myMAENGEL._GEWbezeichnung = syFunktionen.CheckDBNull(myRead.Item("GEWbezeichnung"), enumObjectType.StrTyp)
        Else
            ' No matching row, so Nothing is returned after the reader is closed below.
            myMAENGEL = Nothing
        End If
        ' The reader is closed on both paths, so later commands on the shared gCnn do not meet an
        ' open reader.
        myRead.Close()

        Return myMAENGEL

Err_Read_MAENGEL:
        ' myRead is still Nothing if the error came before ExecuteReader returned, hence the check
        ' before closing. Returning Nothing makes an error look like a missing row to the caller,
        ' apart from the message box.
        If Not myRead Is Nothing AndAlso Not myRead.IsClosed Then myRead.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_MAENGEL")
        Return Nothing
    End Function


    ''' <summary>
    ''' Replaces each double quote with an apostrophe in the listed text fields, so a text such as
    ''' 12" pipe is stored as 12' pipe. The parameter has no declared type, so it is an Object and
    ''' the property calls are late bound. Because MAENGEL is a class, the changes land on the
    ''' caller's object, and the returned reference is that same object.
    ''' </summary>
    Private Function Replace_Az(ByVal mMAENGEL) As MAENGEL

        ' Each field is cleaned on its own. A field left out of this list keeps its double quotes
        ' when it is bound.
        mMAENGEL.MNGeinheitennr = Replace(mMAENGEL.MNGeinheitennr, """", "'")
        mMAENGEL.MNGmangelart = Replace(mMAENGEL.MNGmangelart, """", "'")
        mMAENGEL.MNGbeschreibung = Replace(mMAENGEL.MNGbeschreibung, """", "'")
        mMAENGEL.MNGfestgest_von = Replace(mMAENGEL.MNGfestgest_von, """", "'")
        mMAENGEL.MNGgemeldet_von = Replace(mMAENGEL.MNGgemeldet_von, """", "'")
        mMAENGEL.MNGabnahme_von = Replace(mMAENGEL.MNGabnahme_von, """", "'")
        mMAENGEL.MNGkurztext = Replace(mMAENGEL.MNGkurztext, """", "'")
        mMAENGEL.MNGweiterv = Replace(mMAENGEL.MNGweiterv, """", "'")
        mMAENGEL.MNGabrechnung = Replace(mMAENGEL.MNGabrechnung, """", "'")
        mMAENGEL.MNGzustaendig = Replace(mMAENGEL.MNGzustaendig, """", "'")
        mMAENGEL.MNGmailto = Replace(mMAENGEL.MNGmailto, """", "'")
        mMAENGEL.MNGversnr = Replace(mMAENGEL.MNGversnr, """", "'")
        mMAENGEL.MNGweitere = Replace(mMAENGEL.MNGweitere, """", "'")
        ' In Insert_MAENGEL and Update_MAENGEL the flag is already " " or "*" by this point, so
        ' this call leaves it as it is.
        mMAENGEL.MNGloek = Replace(mMAENGEL.MNGloek, """", "'")
        mMAENGEL.MNGaeuser = Replace(mMAENGEL.MNGaeuser, """", "'")
        mMAENGEL.MNGeruser = Replace(mMAENGEL.MNGeruser, """", "'")
        mMAENGEL.MNGweiterl_an = Replace(mMAENGEL.MNGweiterl_an, """", "'")

        ' These lines cover the location, fu and fa7 fields and the vs text fields, all of which
        ' are bound as parameters in the full insert and update.
        mMAENGEL.MNGlage = Replace(mMAENGEL.MNGlage, """", "'")
        mMAENGEL.MNGfu1 = Replace(mMAENGEL.MNGfu1, """", "'")
        mMAENGEL.MNGfu2 = Replace(mMAENGEL.MNGfu2, """", "'")
        mMAENGEL.MNGfu3 = Replace(mMAENGEL.MNGfu3, """", "'")
        mMAENGEL.MNGfu4 = Replace(mMAENGEL.MNGfu4, """", "'")
        mMAENGEL.MNGfu5 = Replace(mMAENGEL.MNGfu5, """", "'")
        mMAENGEL.MNGfu6 = Replace(mMAENGEL.MNGfu6, """", "'")
        mMAENGEL.MNGfu7 = Replace(mMAENGEL.MNGfu7, """", "'")
        mMAENGEL.MNGfa7 = Replace(mMAENGEL.MNGfa7, """", "'")
        mMAENGEL.MNGfu8 = Replace(mMAENGEL.MNGfu8, """", "'")
        mMAENGEL.MNGvsan = Replace(mMAENGEL.MNGvsan, """", "'")
        mMAENGEL.MNGvszust = Replace(mMAENGEL.MNGvszust, """", "'")
        mMAENGEL.MNGvsfreivon = Replace(mMAENGEL.MNGvsfreivon, """", "'")
        mMAENGEL.MNGvstext = Replace(mMAENGEL.MNGvstext, """", "'")

        ' Callers ignore this value and rely on the in-place changes instead.
        Return mMAENGEL
    End Function

    ''' <summary>
    ''' Appends each value as a positional OleDb parameter named "?". The name plays no part in
    ''' binding; only the order of the arguments does. Nothing becomes String.Empty, so an unset
    ''' text property is stored as an empty string.
    ''' </summary>
    Private Shared Sub AddTextParams(ByVal cmd As OleDb.OleDbCommand, ByVal ParamArray values() As String)
        For Each value As String In values
            ' AddWithValue infers the parameter type from the value, which is always a String
            ' here.
            cmd.Parameters.AddWithValue("?", If(value, String.Empty))
        Next
    End Sub

#Region "Properties ----------------------------------------------------- "

    ''' <summary>
    ''' MNGid is the key that every WHERE clause and the delete cascade use. Delete_MAENGEL treats 0
    ''' as a row that was never stored.
    ''' </summary>
    Private mMNGid As Long
    Public Property MNGid() As Long
        Get
            Return mMNGid
        End Get
        Set(ByVal Value As Long)
            mMNGid = Value
        End Set
    End Property

    ''' <summary>
    ''' The project number also drives the PROJEKT join and is part of the GEWERKE join in
    ''' Read_MAENGEL.
    ''' </summary>
    Private mMNGprojektnr As Long
    Public Property MNGprojektnr() As Long
        Get
            Return mMNGprojektnr
        End Get
        Set(ByVal Value As Long)
            mMNGprojektnr = Value
        End Set
    End Property

    Private mMNGeinheitennr As String
    Public Property MNGeinheitennr() As String
        Get
            Return mMNGeinheitennr
        End Get
        Set(ByVal Value As String)
            mMNGeinheitennr = Value
        End Set
    End Property

    Private mMNGwvnr As Long
    Public Property MNGwvnr() As Long
        Get
            Return mMNGwvnr
        End Get
        Set(ByVal Value As Long)
            mMNGwvnr = Value
        End Set
    End Property

    ''' <summary>
    ''' The address numbers MNGadnrWV, MNGadnrEH, MNGadnr2EH, MNGadnrERL and MNGadnr each drive one
    ''' ADRESSE join whose ADsube text fills an underscore property.
    ''' </summary>
    Private mMNGadnrWV As Long
    Public Property MNGadnrWV() As Long
        Get
            Return mMNGadnrWV
        End Get
        Set(ByVal Value As Long)
            mMNGadnrWV = Value
        End Set
    End Property

    Private mMNGadnrEH As Long
    Public Property MNGadnrEH() As Long
        Get
            Return mMNGadnrEH
        End Get
        Set(ByVal Value As Long)
            mMNGadnrEH = Value
        End Set
    End Property

    Private mMNGadnr2EH As Long
    Public Property MNGadnr2EH() As Long
        Get
            Return mMNGadnr2EH
        End Get
        Set(ByVal Value As Long)
            mMNGadnr2EH = Value
        End Set
    End Property

    Private mMNGadnr As Long
    Public Property MNGadnr() As Long
        Get
            Return mMNGadnr
        End Get
        Set(ByVal Value As Long)
            mMNGadnr = Value
        End Set
    End Property

    Private mMNGmangelart As String
    Public Property MNGmangelart() As String
        Get
            Return mMNGmangelart
        End Get
        Set(ByVal Value As String)
            mMNGmangelart = Value
        End Set
    End Property

    Private mMNGbeschreibung As String
    Public Property MNGbeschreibung() As String
        Get
            Return mMNGbeschreibung
        End Get
        Set(ByVal Value As String)
            mMNGbeschreibung = Value
        End Set
    End Property

    ''' <summary>
    ''' Dates like this one are placed in the SQL text between gAZ, using VB's default
    ''' Date-to-String conversion. An unset Date is the Date type's default value and is written the
    ''' same way as any other date.
    ''' </summary>
    Private mMNGfestgest_am As Date
    Public Property MNGfestgest_am() As Date
        Get
            Return mMNGfestgest_am
        End Get
        Set(ByVal Value As Date)
            mMNGfestgest_am = Value
        End Set
    End Property

    Private mMNGfestgest_von As String
    Public Property MNGfestgest_von() As String
        Get
            Return mMNGfestgest_von
        End Get
        Set(ByVal Value As String)
            mMNGfestgest_von = Value
        End Set
    End Property

    Private mMNGgemeldet_am As Date
    Public Property MNGgemeldet_am() As Date
        Get
            Return mMNGgemeldet_am
        End Get
        Set(ByVal Value As Date)
            mMNGgemeldet_am = Value
        End Set
    End Property

    Private mMNGgemeldet_von As String
    Public Property MNGgemeldet_von() As String
        Get
            Return mMNGgemeldet_von
        End Get
        Set(ByVal Value As String)
            mMNGgemeldet_von = Value
        End Set
    End Property

    Private mMNGabnahmedatum As Date
    Public Property MNGabnahmedatum() As Date
        Get
            Return mMNGabnahmedatum
        End Get
        Set(ByVal Value As Date)
            mMNGabnahmedatum = Value
        End Set
    End Property

    Private mMNGabnahme_von As String
    Public Property MNGabnahme_von() As String
        Get
            Return mMNGabnahme_von
        End Get
        Set(ByVal Value As String)
            mMNGabnahme_von = Value
        End Set
    End Property

    Private mMNGfaellig As Date
    Public Property MNGfaellig() As Date
        Get
            Return mMNGfaellig
        End Get
        Set(ByVal Value As Date)
            mMNGfaellig = Value
        End Set
    End Property

    Private mMNGfaellig1 As Date
    Public Property MNGfaellig1() As Date
        Get
            Return mMNGfaellig1
        End Get
        Set(ByVal Value As Date)
            mMNGfaellig1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as Boolean but exposed as Integer. Setting 1 or any other nonzero value stores True,
    ''' which reads back as -1, while 0 stores False and reads back as 0. The SQL builders write
    ''' this Integer form bare into the statement.
    ''' </summary>
    Private mMNGerledigt As Boolean
    Public Property MNGerledigt() As Integer
        Get
            Return mMNGerledigt
        End Get
        Set(ByVal Value As Integer)
            mMNGerledigt = Value
        End Set
    End Property

    Private mMNGkurztext As String
    Public Property MNGkurztext() As String
        Get
            Return mMNGkurztext
        End Get
        Set(ByVal Value As String)
            mMNGkurztext = Value
        End Set
    End Property

    Private mMNGweiterv As String
    Public Property MNGweiterv() As String
        Get
            Return mMNGweiterv
        End Get
        Set(ByVal Value As String)
            mMNGweiterv = Value
        End Set
    End Property

    Private mMNGabrechnung As String
    Public Property MNGabrechnung() As String
        Get
            Return mMNGabrechnung
        End Get
        Set(ByVal Value As String)
            mMNGabrechnung = Value
        End Set
    End Property

    ''' <summary>
    ''' A value above 0 makes Delete_MAENGEL delete the linked business case. Update_MAENGEL_GF
    ''' writes this field and MNGgfnrpos on their own.
    ''' </summary>
    Private mMNGgfnummer As Long
    Public Property MNGgfnummer() As Long
        Get
            Return mMNGgfnummer
        End Get
        Set(ByVal Value As Long)
            mMNGgfnummer = Value
        End Set
    End Property

    Private mMNGgfnrpos As Long
    Public Property MNGgfnrpos() As Long
        Get
            Return mMNGgfnrpos
        End Get
        Set(ByVal Value As Long)
            mMNGgfnrpos = Value
        End Set
    End Property

    Private mMNGzustaendig As String
    Public Property MNGzustaendig() As String
        Get
            Return mMNGzustaendig
        End Get
        Set(ByVal Value As String)
            mMNGzustaendig = Value
        End Set
    End Property

    ''' <summary>
    ''' Update_MAENGEL_mailto overwrites this column with a timestamp text instead of the value held
    ''' here.
    ''' </summary>
    Private mMNGmailto As String
    Public Property MNGmailto() As String
        Get
            Return mMNGmailto
        End Get
        Set(ByVal Value As String)
            mMNGmailto = Value
        End Set
    End Property

    Private mMNGadnrERL As Long
    Public Property MNGadnrERL() As Long
        Get
            Return mMNGadnrERL
        End Get
        Set(ByVal Value As Long)
            mMNGadnrERL = Value
        End Set
    End Property

    Private mMNGversnr As String
    Public Property MNGversnr() As String
        Get
            Return mMNGversnr
        End Get
        Set(ByVal Value As String)
            mMNGversnr = Value
        End Set
    End Property

    Private mMNGzustbereich As String
    Public Property MNGzustbereich() As String
        Get
            Return mMNGzustbereich
        End Get
        Set(ByVal Value As String)
            mMNGzustbereich = Value
        End Set
    End Property

    ''' <summary>
    ''' Same Boolean-behind-Integer pattern as MNGerledigt: setting 1 reads back as -1.
    ''' </summary>
    Private mMNGgutachten As Boolean
    Public Property MNGgutachten() As Integer
        Get
            Return mMNGgutachten
        End Get
        Set(ByVal Value As Integer)
            mMNGgutachten = Value
        End Set
    End Property

    ''' <summary>
    ''' Amount placed into the SQL text through StrFld between gAZ, and read back with the CurTyp
    ''' tag.
    ''' </summary>
    Private mMNGschaden As Decimal
    Public Property MNGschaden() As Decimal
        Get
            Return mMNGschaden
        End Get
        Set(ByVal Value As Decimal)
            mMNGschaden = Value
        End Set
    End Property

    Private mMNGweitere As String
    Public Property MNGweitere() As String
        Get
            Return mMNGweitere
        End Get
        Set(ByVal Value As String)
            mMNGweitere = Value
        End Set
    End Property

    ''' <summary>
    ''' Text status, written on its own by Update_MAENGEL_Status and also by Update_MAENGEL_md and
    ''' the full update.
    ''' </summary>
    Private mMNGarchiviert As String
    Public Property MNGarchiviert() As String
        Get
            Return mMNGarchiviert
        End Get
        Set(ByVal Value As String)
            mMNGarchiviert = Value
        End Set
    End Property

    ''' <summary>
    ''' Same Boolean-behind-Integer pattern as MNGerledigt, written bare into the SQL as -1 or 0.
    ''' </summary>
    Private mMNGkdbrief As Boolean
    Public Property MNGkdbrief() As Integer
        Get
            Return mMNGkdbrief
        End Get
        Set(ByVal Value As Integer)
            mMNGkdbrief = Value
        End Set
    End Property

    Private mMNGweiterl_am As Date
    Public Property MNGweiterl_am() As Date
        Get
            Return mMNGweiterl_am
        End Get
        Set(ByVal Value As Date)
            mMNGweiterl_am = Value
        End Set
    End Property

    Private mMNGweiterl_an As String
    Public Property MNGweiterl_an() As String
        Get
            Return mMNGweiterl_an
        End Get
        Set(ByVal Value As String)
            mMNGweiterl_an = Value
        End Set
    End Property

    Private mMNGlage As String
    Public Property MNGlage() As String
        Get
            Return mMNGlage
        End Get
        Set(ByVal Value As String)
            mMNGlage = Value
        End Set
    End Property

    Private mMNGraum As String
    Public Property MNGraum() As String
        Get
            Return mMNGraum
        End Get
        Set(ByVal Value As String)
            mMNGraum = Value
        End Set
    End Property

    Private mMNGgeschoss As String
    Public Property MNGgeschoss() As String
        Get
            Return mMNGgeschoss
        End Get
        Set(ByVal Value As String)
            mMNGgeschoss = Value
        End Set
    End Property

    Private mMNGarbeiten As String
    Public Property MNGarbeiten() As String
        Get
            Return mMNGarbeiten
        End Get
        Set(ByVal Value As String)
            mMNGarbeiten = Value
        End Set
    End Property

    ''' <summary>
    ''' fd1 to fd8 are written both by the full update and by Update_MAENGEL_md, which leaves the
    ''' columns outside its list unchanged.
    ''' </summary>
    Private mMNGfd1 As Date
    Public Property MNGfd1() As Date
        Get
            Return mMNGfd1
        End Get
        Set(ByVal Value As Date)
            mMNGfd1 = Value
        End Set
    End Property

    Private mMNGfd2 As Date
    Public Property MNGfd2() As Date
        Get
            Return mMNGfd2
        End Get
        Set(ByVal Value As Date)
            mMNGfd2 = Value
        End Set
    End Property

    Private mMNGfd3 As Date
    Public Property MNGfd3() As Date
        Get
            Return mMNGfd3
        End Get
        Set(ByVal Value As Date)
            mMNGfd3 = Value
        End Set
    End Property

    Private mMNGfd4 As Date
    Public Property MNGfd4() As Date
        Get
            Return mMNGfd4
        End Get
        Set(ByVal Value As Date)
            mMNGfd4 = Value
        End Set
    End Property

    Private mMNGfd5 As Date
    Public Property MNGfd5() As Date
        Get
            Return mMNGfd5
        End Get
        Set(ByVal Value As Date)
            mMNGfd5 = Value
        End Set
    End Property

    Private mMNGfd6 As Date
    Public Property MNGfd6() As Date
        Get
            Return mMNGfd6
        End Get
        Set(ByVal Value As Date)
            mMNGfd6 = Value
        End Set
    End Property

    Private mMNGfd7 As Date
    Public Property MNGfd7() As Date
        Get
            Return mMNGfd7
        End Get
        Set(ByVal Value As Date)
            mMNGfd7 = Value
        End Set
    End Property

    Private mMNGfd8 As Date
    Public Property MNGfd8() As Date
        Get
            Return mMNGfd8
        End Get
        Set(ByVal Value As Date)
            mMNGfd8 = Value
        End Set
    End Property

    ''' <summary>
    ''' fu1 to fu8 and fa7 are always bound as parameters and cleaned of double quotes by Replace_Az
    ''' before each write.
    ''' </summary>
    Private mMNGfu1 As String
    Public Property MNGfu1() As String
        Get
            Return mMNGfu1
        End Get
        Set(ByVal Value As String)
            mMNGfu1 = Value
        End Set
    End Property


    Private mMNGfu2 As String
    Public Property MNGfu2() As String
        Get
            Return mMNGfu2
        End Get
        Set(ByVal Value As String)
            mMNGfu2 = Value
        End Set
    End Property

    Private mMNGfu3 As String
    Public Property MNGfu3() As String
        Get
            Return mMNGfu3
        End Get
        Set(ByVal Value As String)
            mMNGfu3 = Value
        End Set
    End Property

    Private mMNGfu4 As String
    Public Property MNGfu4() As String
        Get
            Return mMNGfu4
        End Get
        Set(ByVal Value As String)
            mMNGfu4 = Value
        End Set
    End Property

    Private mMNGfu5 As String
    Public Property MNGfu5() As String
        Get
            Return mMNGfu5
        End Get
        Set(ByVal Value As String)
            mMNGfu5 = Value
        End Set
    End Property

    Private mMNGfu6 As String
    Public Property MNGfu6() As String
        Get
            Return mMNGfu6
        End Get
        Set(ByVal Value As String)
            mMNGfu6 = Value
        End Set
    End Property

    Private mMNGfu7 As String
    Public Property MNGfu7() As String
        Get
            Return mMNGfu7
        End Get
        Set(ByVal Value As String)
            mMNGfu7 = Value
        End Set
    End Property

    Private mMNGfu8 As String
    Public Property MNGfu8() As String
        Get
            Return mMNGfu8
        End Get
        Set(ByVal Value As String)
            mMNGfu8 = Value
        End Set
    End Property

    ''' <summary>
    ''' MNGfa7 is declared after fu8, but in every statement it is bound between fu7 and fu8. Keep
    ''' that position in the parameter lists.
    ''' </summary>
    Private mMNGfa7 As String
    Public Property MNGfa7() As String
        Get
            Return mMNGfa7
        End Get
        Set(ByVal Value As String)
            mMNGfa7 = Value
        End Set
    End Property

    ''' <summary>
    ''' fr1, fr2 and gwl are date columns placed between gAZ by both the full update and
    ''' Update_MAENGEL_md.
    ''' </summary>
    Private mMNGfr1 As Date
    Public Property MNGfr1() As Date
        Get
            Return mMNGfr1
        End Get
        Set(ByVal Value As Date)
            mMNGfr1 = Value
        End Set
    End Property

    Private mMNGfr2 As Date
    Public Property MNGfr2() As Date
        Get
            Return mMNGfr2
        End Get
        Set(ByVal Value As Date)
            mMNGfr2 = Value
        End Set
    End Property

    Private mMNGgwl As Date
    Public Property MNGgwl() As Date
        Get
            Return mMNGgwl
        End Get
        Set(ByVal Value As Date)
            mMNGgwl = Value
        End Set
    End Property

    ''' <summary>
    ''' Together with MNGprojektnr, MNGgewgruppe and MNGgewerknr select the GEWERKE row whose
    ''' description Read_MAENGEL returns.
    ''' </summary>
    Private mMNGgewgruppe As String
    Public Property MNGgewgruppe() As String
        Get
            Return mMNGgewgruppe
        End Get
        Set(ByVal Value As String)
            mMNGgewgruppe = Value
        End Set
    End Property

    Private mMNGgewerknr As String
    Public Property MNGgewerknr() As String
        Get
            Return mMNGgewerknr
        End Get
        Set(ByVal Value As String)
            mMNGgewerknr = Value
        End Set
    End Property

    ''' <summary>
    ''' Form sheet number. Delete_MAENGEL passes it to syStore_löschen, and Update_MAENGEL_formblatt
    ''' writes it on its own.
    ''' </summary>
    Private mMNGformblatt As Long
    Public Property MNGformblatt() As Long
        Get
            Return mMNGformblatt
        End Get
        Set(ByVal Value As Long)
            mMNGformblatt = Value
        End Set
    End Property

    ''' <summary>
    ''' Deletion flag, normalised to "*" or " " by Insert_MAENGEL and Update_MAENGEL before it is
    ''' bound.
    ''' </summary>
    Private mMNGloek As String
    Public Property MNGloek() As String
        Get
            Return mMNGloek
        End Get
        Set(ByVal Value As String)
            mMNGloek = Value
        End Set
    End Property

    ''' <summary>
    ''' Change stamp. The value held here is only compared in Update_MAENGEL through CheckAEDA, and
    ''' every statement here that writes the column sets it from Now.
    ''' </summary>
    Private mMNGaeda As Date
    Public Property MNGaeda() As Date
        Get
            Return mMNGaeda
        End Get
        Set(ByVal Value As Date)
            mMNGaeda = Value
        End Set
    End Property

    Private mMNGaeuser As String
    Public Property MNGaeuser() As String
        Get
            Return mMNGaeuser
        End Get
        Set(ByVal Value As String)
            mMNGaeuser = Value
        End Set
    End Property

    ''' <summary>
    ''' Creation date. Insert_MAENGEL writes Now in its place, while Update_MAENGEL writes back the
    ''' value held here, so a row keeps the date that Read_MAENGEL loaded.
    ''' </summary>
    Private mMNGerda As Date
    Public Property MNGerda() As Date
        Get
            Return mMNGerda
        End Get
        Set(ByVal Value As Date)
            mMNGerda = Value
        End Set
    End Property

    Private mMNGeruser As String
    Public Property MNGeruser() As String
        Get
            Return mMNGeruser
        End Get
        Set(ByVal Value As String)
            mMNGeruser = Value
        End Set
    End Property

    ''' <summary>
    ''' The _AD, _PJ and _GEWbezeichnung properties are filled only by Read_MAENGEL from the joins,
    ''' and no method of this class writes them back.
    ''' </summary>
    Dim m_ADsubeU As String
    Public Property _ADsubeU() As String
        Get
            Return m_ADsubeU
        End Get
        Set(ByVal Value As String)
            m_ADsubeU = Value
        End Set
    End Property
    Dim m_ADsubeK1 As String
    Public Property _ADsubeK1() As String
        Get
            Return m_ADsubeK1
        End Get
        Set(ByVal Value As String)
            m_ADsubeK1 = Value
        End Set
    End Property
    Dim m_ADsubeK2 As String
    Public Property _ADsubeK2() As String
        Get
            Return m_ADsubeK2
        End Get
        Set(ByVal Value As String)
            m_ADsubeK2 = Value
        End Set
    End Property
    Dim m_ADsubeN As String
    Public Property _ADsubeN() As String
        Get
            Return m_ADsubeN
        End Get
        Set(ByVal Value As String)
            m_ADsubeN = Value
        End Set
    End Property
    Dim m_ADsubeKO As String
    Public Property _ADsubeKO() As String
        Get
            Return m_ADsubeKO
        End Get
        Set(ByVal Value As String)
            m_ADsubeKO = Value
        End Set
    End Property
    Dim m_PJname As String
    Public Property _PJname() As String
        Get
            Return m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property
    Dim m_PJkurzzeichen As String
    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property
    Dim m_PJbereich As String
    Public Property _PJbereich() As String
        Get
            Return m_PJbereich
        End Get
        Set(ByVal Value As String)
            m_PJbereich = Value
        End Set
    End Property
    Dim m_PJland As String
    Public Property _PJland() As String
        Get
            Return m_PJland
        End Get
        Set(ByVal Value As String)
            m_PJland = Value
        End Set
    End Property

    ''' <summary>
    ''' Read_MAENGEL does not set _Docs or _REoffen; they keep 0 unless something assigns them.
    ''' </summary>
    Dim m_Docs As Long
    Public Property _Docs() As Long
        Get
            Return m_Docs
        End Get
        Set(ByVal Value As Long)
            m_Docs = Value
        End Set
    End Property

    Dim m_REoffen As Decimal
    Public Property _REoffen() As Decimal
        Get
            Return m_REoffen
        End Get
        Set(ByVal Value As Decimal)
            m_REoffen = Value
        End Set
    End Property

    Dim m_GEWbezeichnung As String
    Public Property _GEWbezeichnung() As String
        Get
            Return m_GEWbezeichnung
        End Get
        Set(ByVal Value As String)
            m_GEWbezeichnung = Value
        End Set
    End Property


    ''' <summary>
    ''' These vs properties and MNGbesicht are written and read by the full insert, update and read
    ''' only, not by the narrower Update_ methods.
    ''' </summary>
    Private _MNGbesicht As Int32
    Public Property MNGbesicht() As Int32
        Get
            Return _MNGbesicht
        End Get
        Set(ByVal Value As Int32)
            _MNGbesicht = Value
        End Set
    End Property

    Private _MNGvsfall As Int32
    Public Property MNGvsfall() As Int32
        Get
            Return _MNGvsfall
        End Get
        Set(ByVal Value As Int32)
            _MNGvsfall = Value
        End Set
    End Property

    Private _MNGvsdat As Date
    Public Property MNGvsdat() As Date
        Get
            Return _MNGvsdat
        End Get
        Set(ByVal Value As Date)
            _MNGvsdat = Value
        End Set
    End Property

    Private _MNGvsan As String
    Public Property MNGvsan() As String
        Get
            Return _MNGvsan
        End Get
        Set(ByVal Value As String)
            _MNGvsan = Value
        End Set
    End Property

    Private _MNGvszust As String
    Public Property MNGvszust() As String
        Get
            Return _MNGvszust
        End Get
        Set(ByVal Value As String)
            _MNGvszust = Value
        End Set
    End Property

    Private _MNGvsfreidat As Date
    Public Property MNGvsfreidat() As Date
        Get
            Return _MNGvsfreidat
        End Get
        Set(ByVal Value As Date)
            _MNGvsfreidat = Value
        End Set
    End Property

    Private _MNGvsfreivon As String
    Public Property MNGvsfreivon() As String
        Get
            Return _MNGvsfreivon
        End Get
        Set(ByVal Value As String)
            _MNGvsfreivon = Value
        End Set
    End Property

    ''' <summary>
    ''' MNGvssbh and MNGvserst are Double, unlike the Decimal MNGschaden, yet all three are read
    ''' with CurTyp and written through StrFld.
    ''' </summary>
    Private _MNGvssbh As Double
    Public Property MNGvssbh() As Double
        Get
            Return _MNGvssbh
        End Get
        Set(ByVal Value As Double)
            _MNGvssbh = Value
        End Set
    End Property

    Private _MNGvsabger As Int32
    Public Property MNGvsabger() As Int32
        Get
            Return _MNGvsabger
        End Get
        Set(ByVal Value As Int32)
            _MNGvsabger = Value
        End Set
    End Property

    Private _MNGvserst As Double
    Public Property MNGvserst() As Double
        Get
            Return _MNGvserst
        End Get
        Set(ByVal Value As Double)
            _MNGvserst = Value
        End Set
    End Property

    Private _MNGvserstam As Date
    Public Property MNGvserstam() As Date
        Get
            Return _MNGvserstam
        End Get
        Set(ByVal Value As Date)
            _MNGvserstam = Value
        End Set
    End Property

    ''' <summary>
    ''' Free text, bound in the insert just before MNGloek and cleaned by Replace_Az.
    ''' </summary>
    Private _MNGvstext As String
    Public Property MNGvstext() As String
        Get
            Return _MNGvstext
        End Get
        Set(ByVal Value As String)
            _MNGvstext = Value
        End Set
    End Property

#End Region

End Class
