''' <summary>
''' Represents one row of the GFALL_VTL table and also reads and writes that row; a row is
''' identified by the pair GFVgfnummer and GFVadnr in every query. Read_GFALL_VTL and
''' Check_GFALL_VTL run SELECTs on the shared connection GCON.syKonstanten.gCnn, while Insert,
''' Update and Delete build OleDb commands on that connection. Update first reads the stored row and
''' lets CheckAEDA compare its change date with the object's GFVaeda, so an object should come from
''' Read_GFALL_VTL, or carry the stored GFVaeda, before it is updated. Before writing, inserts and
''' updates normalise the object: GFVloek becomes "*" or a space, Replace_Az turns double quotes
''' into single quotes in five text fields, and GFVsort is cut to 48 characters. The properties
''' whose names start with an underscore are plain holders that none of these data methods read or
''' write.
''' </summary>
Public Class GFALL_VTL

    ''' <summary>
    ''' Removes the one row whose keys match the object's GFVgfnummer and GFVadnr. The parameter has
    ''' no declared type, so its properties are resolved late and any object with those two
    ''' properties is accepted. Returns the result of OleCommand; any runtime error jumps to
    ''' MyErrorHandler, which shows the error number and description and returns False.
    ''' </summary>
    Public Function Delete_GFALL_VTL(ByVal mGFALL_VTL) As Boolean
        ' ***************************************************************
        ' Datum:        03.01.2005
        ' Beschreibung: GFALL_VTL löschen
        ' Aufruf:       Delete_GFALL_VTL(mGFALL_VTL_Objekt)
        ' ***************************************************************
        On Error GoTo MyErrorHandler
        Dim mOCMD As OleDb.OleDbCommand
        Dim mSQL As String

        Dim mPK As New GCON.clsPrimarykeyarray
        Dim mRet As Boolean
        mRet = mPK.Add(mGFALL_VTL.GFVgfnummer)
        mRet = mPK.Add(mGFALL_VTL.GFVadnr)

        ' The key values are placed directly into the SQL text, so keys 12 and 7 give "DELETE FROM
        ' GFALL_VTL WHERE GFVgfnummer = 12 AND GFVadnr = 7".
        mSQL = "DELETE FROM GFALL_VTL WHERE GFVgfnummer = " & mGFALL_VTL.GFVgfnummer & " AND GFVadnr = " & mGFALL_VTL.GFVadnr
        mOCMD = New OleDb.OleDbCommand(mSQL, GCON.syKonstanten.gCnn)
        ' The table name goes to OleCommand with the command; a False result from it is passed
        ' straight back to the caller.
        If GCON.syfunktionen.OleCommand(mOCMD, "GFALL_VTL") = False Then Return False

        Return True

MyErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_GFALL_VTL")
        Return False

    End Function

    ''' <summary>
    ''' Writes every column of the existing row back from the object after a change-date check, and
    ''' returns True only when the command succeeded. On success the object's GFVaeda holds the new
    ''' change date, so the same object can be updated again without reading it first.
    ''' </summary>
    Public Function Update_GFALL_VTL(ByVal mGFALL_VTL As GFALL_VTL) As Boolean
        '***************************************************************
        'Datum:        03.01.2005
        'Beschreibung: GFALL_VTL updaten
        'Aufruf:       Update_GFALL_VTL(mGFALL_VTL_Objekt)
        '**************************************************************
        On Error GoTo MyErrorHandler
        Dim mOCMD As OleDb.OleDbCommand
        Dim mSQL As String


        'Aenderungsdatum prüfen
        Dim mGFALL_VTL_Temp As New GFALL_VTL

        Dim mPK As New GCON.clsPrimarykeyarray
        Dim mRet As Boolean
        mRet = mPK.Add(mGFALL_VTL.GFVgfnummer)
        mRet = mPK.Add(mGFALL_VTL.GFVadnr)

        ' A fresh instance does the read, so the caller's object is left untouched. If no row
        ' exists, Read_GFALL_VTL returns Nothing, and the member access on the next line raises an
        ' error that ends in MyErrorHandler with False.
        mGFALL_VTL_Temp = mGFALL_VTL_Temp.Read_GFALL_VTL(mGFALL_VTL.GFVgfnummer, mGFALL_VTL.GFVadnr)

        ' The stored change date (the private field of the freshly read copy) and the caller's
        ' GFVaeda go to CheckAEDA; a False result stops the update before anything is written.
        If GCON.syfunktionen.CheckAEDA(mGFALL_VTL_Temp.mGFVaeda, mGFALL_VTL.GFVaeda) = False Then Return False

        ' Any GFVloek other than "*" is stored as a single space, so "X", "" or Nothing all become
        ' " " and the column gets only "*" or " " from this method.
        If mGFALL_VTL.GFVloek <> "*" Then
            mGFALL_VTL.GFVloek = " "
        End If

        ' Replace_Az changes the same object in place and returns it, so the caller also sees the
        ' replaced quotes.
        mGFALL_VTL = Replace_Az(mGFALL_VTL)

        ' Len of Nothing is 0, so a missing sort text passes unchanged; a 60-character text keeps
        ' its first 48 characters.
        If Len(mGFALL_VTL.GFVsort) > 48 Then
            mGFALL_VTL.GFVsort = mGFALL_VTL.GFVsort.Substring(0, 48)
        End If

        ' OleDb binds "?" by position, so the 21 parameters added below must follow this exact
        ' order: 19 for SET, then 2 for WHERE. The key columns are set to the same values used in
        ' WHERE, so the keys themselves never change here.
        mSQL = "UPDATE GFALL_VTL set GFVgfnummer = ?, GFVadnr = ?, GFVprojektnr = ?, GFVeinheitennr = ?, GFVkvertragsnr = ?, GFVwvertragsnr = ?, GFVsort = ?, GFVzuskennz = ?, GFVkopie = ?, GFVnomail = ?, GFVkaeufer = ?, GFVprojektnrTST = ?, GFVeinheitenTST = ?, GFVerstdat = ?, GFVloek = ?, GFVaeda = ?, GFVaeuser = ?, GFVerda = ?, GFVeruser = ?  WHERE GFVgfnummer = ? AND GFVadnr = ?"

        mOCMD = New OleDb.OleDbCommand(mSQL, GCON.syKonstanten.gCnn)
        ' AddTextParameter sends each value as its string form; the three typed values at the next
        ' block and the two WHERE keys are passed as their own types.
        AddTextParameter(mOCMD, mGFALL_VTL.GFVgfnummer)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVadnr)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVprojektnr)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVeinheitennr)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVkvertragsnr)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVwvertragsnr)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVsort)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVzuskennz)
        ' GFVkopie and GFVnomail are Integer views of Boolean fields, so they arrive as -1 for
        ' True and 0 for False.
        mOCMD.Parameters.AddWithValue("?", mGFALL_VTL.GFVkopie)
        mOCMD.Parameters.AddWithValue("?", mGFALL_VTL.GFVnomail)
        mOCMD.Parameters.AddWithValue("?", mGFALL_VTL.GFVkaeufer)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVprojektnrTST)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVeinheitenTST)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVerstdat)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVloek)
        ' The new change date is taken from Now() once and, after a successful update, set on the
        ' object too, so the caller's copy carries the stored date for a further update.
        Dim mAeda As Date = Now()
        AddTextParameter(mOCMD, mAeda)
        ' The changing user is always the current gWinUser, not the object's GFVaeuser, while the
        ' creation date and user are written back unchanged from the object.
        AddTextParameter(mOCMD, GCON.syKonstanten.gWinUser)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVerda)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVeruser)
        ' The WHERE keys are bound as Long values, unlike the SET copies of the same keys, which
        ' are sent as text.
        mOCMD.Parameters.AddWithValue("?", mGFALL_VTL.GFVgfnummer)
        mOCMD.Parameters.AddWithValue("?", mGFALL_VTL.GFVadnr)
        If GCON.syfunktionen.OleCommand(mOCMD, "GFALL_VTL") = False Then Return False
        ' This runs only after OleCommand returned True, so a failed update leaves the object's
        ' old change date in place.
        mGFALL_VTL.GFVaeda = mAeda

        Return True

MyErrorHandler:
        ' The SQL text is shown with the error; its placeholders are "?" marks, not the values.
        MsgBox(Err.Number & " " & Err.Description & vbNewLine & mSQL, MsgBoxStyle.Critical, "Fehler in Update GFALL_VTL")
        Return False

    End Function

    ''' <summary>
    ''' Adds a new row from the object after the same normalisation as Update. Returns True when
    ''' OleCommand succeeds. On an error, a duplicate key (judged from the error description) gets
    ''' its own message and every other error shows number, description and SQL; both cases return
    ''' False.
    ''' </summary>
    Public Function Insert_GFALL_VTL(ByVal mGFALL_VTL As GFALL_VTL) As Boolean
        '********************************************************************
        'Datum:        03.01.2005
        'Beschreibung: GFALL_VTL insert
        'Aufruf:       Insert_GFALL_VTL(mGFALL_VTL_Objekt)
        '*******************************************************************
        On Error GoTo MyErrorHandler

        If mGFALL_VTL.GFVloek <> "*" Then
            mGFALL_VTL.GFVloek = " "
        End If

        mGFALL_VTL = Replace_Az(mGFALL_VTL)

        If Len(mGFALL_VTL.GFVsort) > 48 Then
            mGFALL_VTL.GFVsort = mGFALL_VTL.GFVsort.Substring(0, 48)
        End If

        Dim mOCMD As OleDb.OleDbCommand
        Dim mSQL As String

        mSQL = "INSERT INTO GFALL_VTL (GFVgfnummer, GFVadnr, GFVprojektnr, GFVeinheitennr, GFVkvertragsnr, GFVwvertragsnr, GFVsort, GFVzuskennz, GFVkopie, GFVnomail, GFVkaeufer, GFVprojektnrTST, GFVeinheitenTST, GFVerstdat, GFVloek, GFVaeda, GFVaeuser, GFVerda, GFVeruser) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        mOCMD = New OleDb.OleDbCommand(mSQL, GCON.syKonstanten.gCnn)
        ' AddInsertParameters writes Now() and gWinUser into both the change and the creation
        ' columns, so GFVaeda, GFVaeuser, GFVerda and GFVeruser set on the object are not stored.
        AddInsertParameters(mOCMD, mGFALL_VTL)
        If GCON.syfunktionen.OleCommand(mOCMD, "GFALL_VTL") = False Then Return False

        Return True

MyErrorHandler:
        ' DupKeyError looks only at the error text; the message in this branch tells the user that
        ' a record with this key already exists.
        If GCON.syfunktionen.DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert GFALL_VTL")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description & vbNewLine & mSQL, MsgBoxStyle.Critical, "Fehler in Insert GFALL_VTL")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Inserts like Insert_GFALL_VTL but runs the command itself with ExecuteNonQuery and counts a
    ''' duplicate key as success. Calling it again for an existing key therefore leaves the stored
    ''' row as it is and returns True. The parameter is untyped, so its properties are resolved
    ''' late.
    ''' </summary>
    Public Function Insert_GFALL_VTL_nocheck(ByVal mGFALL_VTL) As Boolean
        '********************************************************************
        'Datum:        03.01.2005
        'Beschreibung: GFALL_VTL insert
        'Aufruf:       Insert_GFALL_VTL_nocheck(mGFALL_VTL_Objekt)
        '*******************************************************************
        On Error GoTo MyErrorHandler

        If mGFALL_VTL.GFVloek <> "*" Then
            mGFALL_VTL.GFVloek = " "
        End If

        mGFALL_VTL = Replace_Az(mGFALL_VTL)

        If Len(mGFALL_VTL.GFVsort) > 48 Then
            mGFALL_VTL.GFVsort = mGFALL_VTL.GFVsort.Substring(0, 48)
        End If

        Dim mOCMD As OleDb.OleDbCommand
        Dim mSQL As String

        mSQL = "INSERT INTO GFALL_VTL (GFVgfnummer, GFVadnr, GFVprojektnr, GFVeinheitennr, GFVkvertragsnr, GFVwvertragsnr, GFVsort, GFVzuskennz, GFVkopie, GFVnomail, GFVkaeufer, GFVprojektnrTST, GFVeinheitenTST, GFVerstdat, GFVloek, GFVaeda, GFVaeuser, GFVerda, GFVeruser) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        mOCMD = New OleDb.OleDbCommand(mSQL, GCON.syKonstanten.gCnn)
        AddInsertParameters(mOCMD, mGFALL_VTL)
        ' ExecuteNonQuery raises an error on failure, which sends control to MyErrorHandler, where
        ' the duplicate test decides the result.
        mOCMD.ExecuteNonQuery()

        Return True

MyErrorHandler:
        If GCON.syfunktionen.DupKeyError(Err.Description) = True Then
            ' A row with this key already exists, so the insert is treated as done and no message
            ' is shown.
            Return True
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description & vbNewLine & mSQL, MsgBoxStyle.Critical, "Fehler in Insert GFALL_VTL")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads the row with the given keys into a new object and returns it, or returns Nothing when
    ''' no row matches or an error occurred, so callers must test the result for Nothing before
    ''' using it. Only the first row of the result is used.
    ''' </summary>
    Public Function Read_GFALL_VTL(ByVal nGFVgfnummer As Long, ByVal nGVFadnr As Long) As GFALL_VTL
        '******************************************************************
        'Datum:        03.01.2005
        'Beschreibung: GFALL_VTL lesen
        'Aufruf:       Read_GFALL_VTL(lngGFVgfnummer, lngGVFadnr)
        '*****************************************************************
        On Error GoTo MyErrorHandler

        Dim mOCMD As OleDb.OleDbCommand
        Dim mODR As OleDb.OleDbDataReader
        Dim mSQL As String

        Dim mGFALL_VTL As New GFALL_VTL

        mSQL = "SELECT * FROM GFALL_VTL WHERE GFVgfnummer = " & nGFVgfnummer & " AND GFVadnr = " & nGVFadnr

        mOCMD = New OleDb.OleDbCommand(mSQL, GCON.syKonstanten.gCnn)
        mODR = mOCMD.ExecuteReader
        ' Read moves to the first row if there is one; HasRows then tells whether the query
        ' returned anything at all.
        mODR.Read()

        If mODR.HasRows = True Then
            ' Each column goes through CheckDBNull with the type the property expects, so a NULL
            ' in the database becomes a value of that type instead of DBNull. GFVkopie and
            ' GFVnomail are read as Boolean and pass through the Integer setters.
            mGFALL_VTL.GFVgfnummer = GCON.syfunktionen.CheckDBNull(mODR("GFVgfnummer"), GCON.syKonstanten.enumObjectType.oInteger)
            mGFALL_VTL.GFVadnr = GCON.syfunktionen.CheckDBNull(mODR("GFVadnr"), GCON.syKonstanten.enumObjectType.oInteger)
            mGFALL_VTL.GFVprojektnr = GCON.syfunktionen.CheckDBNull(mODR("GFVprojektnr"), GCON.syKonstanten.enumObjectType.oInteger)
            mGFALL_VTL.GFVeinheitennr = GCON.syfunktionen.CheckDBNull(mODR("GFVeinheitennr"), GCON.syKonstanten.enumObjectType.oString)
            mGFALL_VTL.GFVkvertragsnr = GCON.syfunktionen.CheckDBNull(mODR("GFVkvertragsnr"), GCON.syKonstanten.enumObjectType.oInteger)
            mGFALL_VTL.GFVwvertragsnr = GCON.syfunktionen.CheckDBNull(mODR("GFVwvertragsnr"), GCON.syKonstanten.enumObjectType.oInteger)
            mGFALL_VTL.GFVsort = GCON.syfunktionen.CheckDBNull(mODR("GFVsort"), GCON.syKonstanten.enumObjectType.oString)
            mGFALL_VTL.GFVzuskennz = GCON.syfunktionen.CheckDBNull(mODR("GFVzuskennz"), GCON.syKonstanten.enumObjectType.oString)
            mGFALL_VTL.GFVkopie = GCON.syfunktionen.CheckDBNull(mODR("GFVkopie"), GCON.syKonstanten.enumObjectType.oBoolean)
            mGFALL_VTL.GFVnomail = GCON.syfunktionen.CheckDBNull(mODR("GFVnomail"), GCON.syKonstanten.enumObjectType.oBoolean)
            mGFALL_VTL.GFVkaeufer = GCON.syfunktionen.CheckDBNull(mODR("GFVkaeufer"), GCON.syKonstanten.enumObjectType.oInteger)
            mGFALL_VTL.GFVprojektnrTST = GCON.syfunktionen.CheckDBNull(mODR("GFVprojektnrTST"), GCON.syKonstanten.enumObjectType.oInteger)
            mGFALL_VTL.GFVeinheitenTST = GCON.syfunktionen.CheckDBNull(mODR("GFVeinheitenTST"), GCON.syKonstanten.enumObjectType.oString)
            mGFALL_VTL.GFVerstdat = GCON.syfunktionen.CheckDBNull(mODR("GFVerstdat"), GCON.syKonstanten.enumObjectType.oDAT)
            mGFALL_VTL.GFVloek = GCON.syfunktionen.CheckDBNull(mODR("GFVloek"), GCON.syKonstanten.enumObjectType.oString)
            mGFALL_VTL.GFVaeda = GCON.syfunktionen.CheckDBNull(mODR("GFVaeda"), GCON.syKonstanten.enumObjectType.oDAT)
            mGFALL_VTL.GFVaeuser = GCON.syfunktionen.CheckDBNull(mODR("GFVaeuser"), GCON.syKonstanten.enumObjectType.oString)
            mGFALL_VTL.GFVerda = GCON.syfunktionen.CheckDBNull(mODR("GFVerda"), GCON.syKonstanten.enumObjectType.oDAT)
            mGFALL_VTL.GFVeruser = GCON.syfunktionen.CheckDBNull(mODR("GFVeruser"), GCON.syKonstanten.enumObjectType.oString)
        Else
            ' No matching row: the new instance is dropped so the caller receives Nothing.
            mGFALL_VTL = Nothing
        End If

        ' On this path the reader is closed before returning, so the shared connection is free for
        ' the next command.
        mODR.Close()

        Return mGFALL_VTL

MyErrorHandler:
        ' After the message the function returns Nothing, the same result as a missing row.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_GFALL_VTL")
        Return Nothing

    End Function

    ''' <summary>
    ''' Tells whether a row with the two keys exists by selecting only the key column. Shared, so it
    ''' needs no instance. An error also returns False after a message, so False means either no row
    ''' or a failed query.
    ''' </summary>
    Public Shared Function Check_GFALL_VTL(ByVal nGFVgfnummer As Long, ByVal nGFVadnr As Long) As Boolean
        '******************************************************************
        'Datum:        12.06.2006
        'Beschreibung: check GFALL_VTL
        'Aufruf:       Check_GFALL_VTL(nGFVgfnummer, nGFVadnr)
        '*****************************************************************
        On Error GoTo MyErrorHandler

        Dim mOCMD As OleDb.OleDbCommand
        Dim mODR As OleDb.OleDbDataReader
        Dim mSQL As String

        Dim mGFALL_VTL As New GFALL_VTL

        mSQL = "SELECT GFVgfnummer FROM GFALL_VTL WHERE GFVgfnummer = " & nGFVgfnummer & " AND GFVadnr =" & nGFVadnr

        mOCMD = New OleDb.OleDbCommand(mSQL, GCON.syKonstanten.gCnn)
        mODR = mOCMD.ExecuteReader
        mODR.Read()

        ' The reader is closed on both branches before returning, so the shared connection can run
        ' the next command.
        If mODR.HasRows = True Then
            mODR.Close()
            Return True
        Else
            mODR.Close()
            Return False
        End If

MyErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Check_GFALL_VTL")
        Return False

    End Function

    ''' <summary>
    ''' Concatenating with "" turns any value into its string form, so 12 becomes "12", a Date
    ''' becomes its default text and Nothing becomes "". Every parameter is named "?" because OleDb
    ''' placeholders are matched by position, not by name.
    ''' </summary>
    Private Shared Sub AddTextParameter(ByVal mOCMD As OleDb.OleDbCommand, ByVal mValue As Object)
        mOCMD.Parameters.AddWithValue("?", "" & mValue)
    End Sub

    ''' <summary>
    ''' Adds the 19 INSERT values in the same order as the column list of both insert methods. Both
    ''' date columns get their own Now() call and both user columns get gWinUser, regardless of what
    ''' the object holds.
    ''' </summary>
    Private Shared Sub AddInsertParameters(ByVal mOCMD As OleDb.OleDbCommand, ByVal mGFALL_VTL As GFALL_VTL)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVgfnummer)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVadnr)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVprojektnr)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVeinheitennr)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVkvertragsnr)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVwvertragsnr)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVsort)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVzuskennz)
        ' These three are passed with their own types: the two flags as -1 or 0 and the buyer
        ' field as Integer.
        mOCMD.Parameters.AddWithValue("?", mGFALL_VTL.GFVkopie)
        mOCMD.Parameters.AddWithValue("?", mGFALL_VTL.GFVnomail)
        mOCMD.Parameters.AddWithValue("?", mGFALL_VTL.GFVkaeufer)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVprojektnrTST)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVeinheitenTST)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVerstdat)
        AddTextParameter(mOCMD, mGFALL_VTL.GFVloek)
        AddTextParameter(mOCMD, Now())
        AddTextParameter(mOCMD, GCON.syKonstanten.gWinUser)
        AddTextParameter(mOCMD, Now())
        AddTextParameter(mOCMD, GCON.syKonstanten.gWinUser)
    End Sub

    ''' <summary>
    ''' Replaces every double quote with a single quote in GFVeinheitennr, GFVzuskennz, GFVloek,
    ''' GFVaeuser and GFVeruser, e.g. A"B becomes A'B. The object is changed in place and returned,
    ''' and the untyped parameter is resolved late.
    ''' </summary>
    Private Function Replace_Az(ByVal mGFALL_VTL) As GFALL_VTL
        mGFALL_VTL.GFVeinheitennr = Replace(mGFALL_VTL.GFVeinheitennr, """", "'")
        mGFALL_VTL.GFVzuskennz = Replace(mGFALL_VTL.GFVzuskennz, """", "'")
        mGFALL_VTL.GFVloek = Replace(mGFALL_VTL.GFVloek, """", "'")
        mGFALL_VTL.GFVaeuser = Replace(mGFALL_VTL.GFVaeuser, """", "'")
        mGFALL_VTL.GFVeruser = Replace(mGFALL_VTL.GFVeruser, """", "'")
        Return mGFALL_VTL
    End Function

#Region "Deklarationen"
    ''' <summary>
    ''' Backing fields for the 19 table columns, in the order used by the INSERT column list.
    ''' </summary>
    Dim mGFVgfnummer As Long
    Dim mGFVadnr As Long
    Dim mGFVprojektnr As Long
    Dim mGFVeinheitennr As String
    Dim mGFVkvertragsnr As Long
    Dim mGFVwvertragsnr As Long
    Dim mGFVsort As String
    Dim mGFVzuskennz As String
    ''' <summary>
    ''' The two flags are held as Boolean but exposed as Integer by their properties.
    ''' </summary>
    Dim mGFVkopie As Boolean
    Dim mGFVnomail As Boolean
    Dim mGFVkaeufer As Integer
    Dim mGFVprojektnrTST As Long
    Dim mGFVeinheitenTST As String
    Dim mGFVerstdat As Date
    Dim mGFVloek As String
    Dim mGFVaeda As Date
    Dim mGFVaeuser As String
    Dim mGFVerda As Date
    Dim mGFVeruser As String


#End Region

#Region "Properties"
    ''' <summary>
    ''' First half of the key; with GFVadnr it selects the row in every query of this class.
    ''' </summary>
    Public Property GFVgfnummer() As Long
        Get
            GFVgfnummer = mGFVgfnummer
        End Get
        Set(ByVal Value As Long)
            mGFVgfnummer = Value
        End Set
    End Property

    Public Property GFVadnr() As Long
        Get
            GFVadnr = mGFVadnr
        End Get
        Set(ByVal Value As Long)
            mGFVadnr = Value
        End Set
    End Property

    Public Property GFVprojektnr() As Long
        Get
            GFVprojektnr = mGFVprojektnr
        End Get
        Set(ByVal Value As Long)
            mGFVprojektnr = Value
        End Set
    End Property

    Public Property GFVeinheitennr() As String
        Get
            GFVeinheitennr = mGFVeinheitennr
        End Get
        Set(ByVal Value As String)
            mGFVeinheitennr = Value
        End Set
    End Property

    Public Property GFVkvertragsnr() As Long
        Get
            GFVkvertragsnr = mGFVkvertragsnr
        End Get
        Set(ByVal Value As Long)
            mGFVkvertragsnr = Value
        End Set
    End Property

    Public Property GFVwvertragsnr() As Long
        Get
            GFVwvertragsnr = mGFVwvertragsnr
        End Get
        Set(ByVal Value As Long)
            mGFVwvertragsnr = Value
        End Set
    End Property

    ''' <summary>
    ''' Not limited here; Insert and Update cut it to 48 characters before writing.
    ''' </summary>
    Public Property GFVsort() As String
        Get
            GFVsort = mGFVsort
        End Get
        Set(ByVal Value As String)
            mGFVsort = Value
        End Set
    End Property

    Public Property GFVzuskennz() As String
        Get
            GFVzuskennz = mGFVzuskennz
        End Get
        Set(ByVal Value As String)
            mGFVzuskennz = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading returns CInt of the Boolean, so True gives -1. Setting uses CBool, so any non-zero
    ''' value, such as 2, is stored as True and read back as -1.
    ''' </summary>
    Public Property GFVkopie() As Integer
        Get
            GFVkopie = CInt(mGFVkopie)
        End Get
        Set(ByVal Value As Integer)
            mGFVkopie = CBool(Value)
        End Set
    End Property

    ''' <summary>
    ''' Same conversion as GFVkopie: non-zero becomes True, which reads back as -1.
    ''' </summary>
    Public Property GFVnomail() As Integer
        Get
            GFVnomail = CInt(mGFVnomail)
        End Get
        Set(ByVal Value As Integer)
            mGFVnomail = CBool(Value)
        End Set
    End Property

    Public Property GFVkaeufer() As Integer
        Get
            GFVkaeufer = mGFVkaeufer
        End Get
        Set(ByVal Value As Integer)
            mGFVkaeufer = Value
        End Set
    End Property

    Public Property GFVprojektnrTST() As Long
        Get
            GFVprojektnrTST = mGFVprojektnrTST
        End Get
        Set(ByVal Value As Long)
            mGFVprojektnrTST = Value
        End Set
    End Property

    Public Property GFVeinheitenTST() As String
        Get
            GFVeinheitenTST = mGFVeinheitenTST
        End Get
        Set(ByVal Value As String)
            mGFVeinheitenTST = Value
        End Set
    End Property

    Public Property GFVerstdat() As Date
        Get
            GFVerstdat = mGFVerstdat
        End Get
        Set(ByVal Value As Date)
            mGFVerstdat = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert and Update store only "*" or " " in this column; any other value is replaced with a
    ''' space first.
    ''' </summary>
    Public Property GFVloek() As String
        Get
            GFVloek = mGFVloek
        End Get
        Set(ByVal Value As String)
            mGFVloek = Value
        End Set
    End Property

    ''' <summary>
    ''' Update compares this value with the stored change date and, after a successful write, sets
    ''' it to the new date.
    ''' </summary>
    Public Property GFVaeda() As Date
        Get
            GFVaeda = mGFVaeda
        End Get
        Set(ByVal Value As Date)
            mGFVaeda = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled by Read_GFALL_VTL, but Insert and Update always write gWinUser to the column instead.
    ''' </summary>
    Public Property GFVaeuser() As String
        Get
            GFVaeuser = mGFVaeuser
        End Get
        Set(ByVal Value As String)
            mGFVaeuser = Value
        End Set
    End Property

    ''' <summary>
    ''' Update writes this value back unchanged, while Insert always stores Now() instead.
    ''' </summary>
    Public Property GFVerda() As Date
        Get
            GFVerda = mGFVerda
        End Get
        Set(ByVal Value As Date)
            mGFVerda = Value
        End Set
    End Property

    Public Property GFVeruser() As String
        Get
            GFVeruser = mGFVeruser
        End Get
        Set(ByVal Value As String)
            mGFVeruser = Value
        End Set
    End Property


    ''' <summary>
    ''' This and the following underscore properties are plain holders with no columns in the SQL
    ''' here; callers fill and read them.
    ''' </summary>
    Private m_ADsube As String
    Public Property _ADsube() As String
        Get
            _ADsube = m_ADsube
        End Get
        Set(ByVal Value As String)
            m_ADsube = Value
        End Set
    End Property

    Private m_ADemail As String
    Public Property _ADemail() As String
        Get
            _ADemail = m_ADemail
        End Get
        Set(ByVal Value As String)
            m_ADemail = Value
        End Set
    End Property


    'ADsubeF,ADland,ADplz,ADort
    Private m_ADsubeF As String
    Public Property _ADsubeF() As String
        Get
            _ADsubeF = m_ADsubeF
        End Get
        Set(ByVal Value As String)
            m_ADsubeF = Value
        End Set
    End Property

    Private m_ADland As String
    Public Property _ADland() As String
        Get
            _ADland = m_ADland
        End Get
        Set(ByVal Value As String)
            m_ADland = Value
        End Set
    End Property

    Private m_ADplz As String
    Public Property _ADplz() As String
        Get
            _ADplz = m_ADplz
        End Get
        Set(ByVal Value As String)
            m_ADplz = Value
        End Set
    End Property

    Private m_ADort As String
    Public Property _ADort() As String
        Get
            _ADort = m_ADort
        End Get
        Set(ByVal Value As String)
            m_ADort = Value
        End Set
    End Property

    Private m_GFdatum As Date
    Public Property _GFdatum() As Date
        Get
            _GFdatum = m_GFdatum
        End Get
        Set(ByVal Value As Date)
            m_GFdatum = Value
        End Set
    End Property

    Private m_GFbezeichnung As String
    Public Property _GFbezeichnung() As String
        Get
            _GFbezeichnung = m_GFbezeichnung
        End Get
        Set(ByVal Value As String)
            m_GFbezeichnung = Value
        End Set
    End Property

    Private m_GFbemerkung As String
    Public Property _GFbemerkung() As String
        Get
            _GFbemerkung = m_GFbemerkung
        End Get
        Set(ByVal Value As String)
            m_GFbemerkung = Value
        End Set
    End Property

    Private m_GFprojektnr As Long
    Public Property _GFprojektnr() As Long
        Get
            _GFprojektnr = m_GFprojektnr
        End Get
        Set(ByVal Value As Long)
            m_GFprojektnr = Value
        End Set
    End Property

    Private m_GFeinheitennr As String
    Public Property _GFeinheitennr() As String
        Get
            _GFeinheitennr = m_GFeinheitennr
        End Get
        Set(ByVal Value As String)
            m_GFeinheitennr = Value
        End Set
    End Property

    Private m_GFkategorie As String
    Public Property _GFkategorie() As String
        Get
            _GFkategorie = m_GFkategorie
        End Get
        Set(ByVal Value As String)
            m_GFkategorie = Value
        End Set
    End Property

    Private m_GFklasse As String
    Public Property _GFklasse() As String
        Get
            _GFklasse = m_GFklasse
        End Get
        Set(ByVal Value As String)
            m_GFklasse = Value
        End Set
    End Property

    Private m_GFfiletype As String
    Public Property _GFfiletype() As String
        Get
            _GFfiletype = m_GFfiletype
        End Get
        Set(ByVal Value As String)
            m_GFfiletype = Value
        End Set
    End Property

    Private m_GFlink As String

    Public Property _GFlink() As String
        Get
            _GFlink = m_GFlink
        End Get
        Set(ByVal Value As String)
            m_GFlink = Value
        End Set
    End Property

    Private m_GVLbezeichnung As String
    Public Property _GVLbezeichnung() As String
        Get
            _GVLbezeichnung = m_GVLbezeichnung
        End Get
        Set(ByVal Value As String)
            m_GVLbezeichnung = Value
        End Set
    End Property

    Private m_GFkvertragsnr As Long
    Public Property _GFkvertragsnr() As Long
        Get
            _GFkvertragsnr = m_GFkvertragsnr
        End Get
        Set(ByVal Value As Long)
            m_GFkvertragsnr = Value
        End Set
    End Property

    Private m_GFmvertragsnr As Long
    Public Property _GFmvertragsnr() As Long
        Get
            _GFmvertragsnr = m_GFmvertragsnr
        End Get
        Set(ByVal Value As Long)
            m_GFmvertragsnr = Value
        End Set
    End Property

    Private m_GFwvertragsnr As Long
    Public Property _GFwvertragsnr() As Long
        Get
            _GFwvertragsnr = m_GFwvertragsnr
        End Get
        Set(ByVal Value As Long)
            m_GFwvertragsnr = Value
        End Set
    End Property

    Private m_GFerposnr As Long
    Public Property _GFerposnr() As Long
        Get
            _GFerposnr = m_GFerposnr
        End Get
        Set(ByVal Value As Long)
            m_GFerposnr = Value
        End Set
    End Property

    Private m_GFmangelid As Long
    Public Property _GFmangelid() As Long
        Get
            _GFmangelid = m_GFmangelid
        End Get
        Set(ByVal Value As Long)
            m_GFmangelid = Value
        End Set
    End Property

    Private m_GFgfvorlagenr As Long
    Public Property _GFgfvorlagenr() As Long
        Get

            _GFgfvorlagenr = m_GFgfvorlagenr
        End Get
        Set(ByVal Value As Long)
            m_GFgfvorlagenr = Value
        End Set
    End Property

    Private m_GFdocs As Long
    Public Property _GFdocs() As Long
        Get
            _GFdocs = m_GFdocs
        End Get
        Set(ByVal Value As Long)
            m_GFdocs = Value
        End Set
    End Property

    Private m_GFeruser As String
    Public Property _GFeruser() As String
        Get
            _GFeruser = m_GFeruser
        End Get
        Set(ByVal Value As String)
            m_GFeruser = Value
        End Set
    End Property

    Private m_GFaeuser As String
    Public Property _GFaeuser() As String
        Get
            _GFaeuser = m_GFaeuser
        End Get
        Set(ByVal Value As String)
            m_GFaeuser = Value
        End Set
    End Property

    Private m_GFerda As Date
    Public Property _GFerda() As Date
        Get
            _GFerda = m_GFerda
        End Get
        Set(ByVal Value As Date)
            m_GFerda = Value
        End Set
    End Property

    Private m_GFaeda As Date
    Public Property _GFaeda() As Date
        Get
            _GFaeda = m_GFaeda
        End Get
        Set(ByVal Value As Date)
            m_GFaeda = Value
        End Set
    End Property

    Private m_GFAstoreid As Long
    Public Property _GFAstoreid() As Long
        Get
            _GFAstoreid = m_GFAstoreid
        End Get
        Set(ByVal Value As Long)
            m_GFAstoreid = Value
        End Set
    End Property

    Private m_PJkurzzeichen As String
    Public Property _PJkurzzeichen() As String
        Get
            _PJkurzzeichen = m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property

    Private m_PJname As String
    Public Property _PJname() As String
        Get
            _PJname = m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property
    Private m_TMNid As Long

    ''' <summary>
    ''' The getter uses Return instead of assigning to the property name, which has the same effect
    ''' as in the other properties.
    ''' </summary>
    Public Property _TMNid() As Long
        Get
            Return m_TMNid
        End Get
        Set(value As Long)
            m_TMNid = value
        End Set
    End Property

#End Region


End Class
