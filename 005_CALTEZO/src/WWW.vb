' Holds one row of the WWW table, keyed by WWart, WWprojektnr and WWeinheitennr, and reads,
' inserts, updates and deletes such rows through the shared connection gCnn with positional OleDb
' parameters. The methods are instance methods that take the record to act on as an argument, so
' callers create a WWW instance and pass it or another instance in. The read methods return a new
' filled instance or Nothing. Write paths first pass the record through Replace_Az and fill
' defaults for WWguid and WWhaus. They then bind all columns in one fixed order through AddWerte
' and run the command via syFunktionen.OleCommand. Init_WWW combines these steps: it reads the 'T'
' row for a unit, builds a default title if none is stored, and then inserts or updates.
Imports GCON

Public Class WWW
    ''' <summary>
    ''' The first three fields form the row key used by every WHERE clause here; Init_WWW and the
    ''' GUID lookup work with the WWart value 'T'.
    ''' </summary>
    Private mWWart As String
    Private mWWprojektnr As Long
    Private mWWeinheitennr As String
    Private mWWtext1 As String
    Private mWWtext2 As String
    Private mWWtext3 As String
    Private mWWtext4 As String
    Private mWWtext5 As String
    Private mWWsort As Long
    Private mWWadnr As Long
    Private mWWvktop As String
    Private mWWvktopz As Decimal
    Private mWWvktg As Decimal
    Private mWWvkcp As Decimal
    ''' <summary>
    ''' Both coordinate fields are stored as Decimal but exposed through Double properties, so each
    ''' get and set converts between the two types.
    ''' </summary>
    Private mWWgeol As Decimal
    Private mWWgeob As Decimal
    Private mWWlink As String
    Private mWWportale As String
    Private mWWlift As String
    Private mWWguid As String
    Private mWWstrasse As String
    Private mWWhnr As String
    Private mWWbes As String
    Private mWWhaus As String

    ''' <summary>
    ''' Removes the row whose key matches the passed record and returns True when
    ''' syFunktionen.OleCommand reports success. The parameter has no declared type, so its members
    ''' are resolved at run time, and an object without these properties raises an error that lands
    ''' in Err_. A Nothing key string is sent as an empty string.
    ''' </summary>
    Function Delete_WWW(ByVal mWWW) As Boolean
        'Loschen
        On Error GoTo Err_

        Dim mysql As String

        mysql = "DELETE FROM WWW  WHERE WWart = ? AND WWprojektnr = ? AND WWeinheitennr = ?"

        ' OleDb binds ? placeholders by position and ignores the names, so the three values must
        ' be added in the order WWart, WWprojektnr, WWeinheitennr, matching the WHERE clause.
        Dim myoleDBCommand1 As New OleDb.OleDbCommand(mysql, gCnn)
        myoleDBCommand1.Parameters.AddWithValue("@WWart", If(mWWW.wwart, ""))
        myoleDBCommand1.Parameters.AddWithValue("@WWprojektnr", mWWW.WWprojektnr)
        myoleDBCommand1.Parameters.AddWithValue("@WWeinheitennr", If(mWWW.wweinheitennr, ""))
        ' When OleCommand reports failure the method returns False directly, without going through
        ' Err_ or showing its message.
        If Not syFunktionen.OleCommand(myoleDBCommand1, "WWW") Then Return False
        Return True

Err_:

        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Delete_WWW")
        Return False

    End Function
    ''' <summary>
    ''' Writes every column of the passed record to the row with the same key. Because SET and WHERE
    ''' both take the key from this one record, the key columns are rewritten with their own values,
    ''' and a record whose key was changed in memory targets the row with the new key. The record is
    ''' changed in place: quotes in the texts are replaced and an empty WWguid or WWhaus is filled,
    ''' so the caller sees those values afterwards.
    ''' </summary>
    Function Update_WWW(ByVal mWWW As WWW) As Boolean
        'Ändern
        Dim mysql As String
        Dim myWWW As New WWW
        Dim myoleDBCommand1 As OleDb.OleDbCommand

        On Error GoTo Err_

        Replace_Az(mWWW)

        ' A Nothing string also compares equal to "" in Visual Basic, so both missing and empty
        ' GUIDs get a new one; an existing GUID is kept, unlike in Insert_WWW.
        If mWWW.WWguid = "" Then
            mWWW.WWguid = System.Guid.NewGuid.ToString
        End If

        ' An empty house value is stored as "0", the same default Insert_WWW applies.
        If mWWW.WWhaus = "" Then
            mWWW.WWhaus = "0"
        End If

        ' The SET list must stay in the exact order AddWerte adds its 24 values, with WWsort last;
        ' adding or moving a column here needs the same change there and in the INSERT column
        ' list.
        mysql = "UPDATE WWW set WWart = ?" &
                ", WWprojektnr = ?" &
                ", WWeinheitennr = ?" &
                ", WWtext1 = ?" &
                ", WWtext2 = ?" &
                ", WWtext3 = ?" &
                ", WWtext4 = ?" &
                ", WWtext5 = ?" &
                ", WWadnr = ?" &
                ", WWvktop = ?" &
                ", WWvktopz = ?" &
                ", WWvktg = ?" &
                ", WWvkcp = ?" &
                ", WWgeol = ?" &
                ", WWgeob = ?" &
                ", WWlink = ?" &
                ", WWlift = ?" &
                ", WWguid = ?" &
                ", WWstrasse = ?" &
                ", WWhnr = ?" &
                ", WWportale = ?" &
                ", WWbes = ?" &
                ", WWhaus = ?" &
                ", WWsort = ?" &
                "  WHERE WWart = ? AND WWprojektnr = ? AND WWeinheitennr = ?"

        myoleDBCommand1 = New OleDb.OleDbCommand(mysql, gCnn)
        AddWerte(myoleDBCommand1, mWWW)
        ' The three key values for the WHERE clause are added after the 24 SET values, so they
        ' fill placeholders 25 to 27.
        myoleDBCommand1.Parameters.AddWithValue("@kWWart", If(mWWW.WWart, ""))
        myoleDBCommand1.Parameters.AddWithValue("@kWWprojektnr", mWWW.WWprojektnr)
        myoleDBCommand1.Parameters.AddWithValue("@kWWeinheitennr", If(mWWW.WWeinheitennr, ""))
        If Not syFunktionen.OleCommand(myoleDBCommand1, "WWW") Then Return False
        Return True

Err_:

        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update WWW")
        Return False

    End Function
    ''' <summary>
    ''' Changes only the WWportale column of the row with the passed key and leaves every other
    ''' stored column as it is. Replace_Az still edits the text fields of the passed record in
    ''' memory, though none of them is written here.
    ''' </summary>
    Function Update_WWW_Portale(ByVal mWWW As WWW) As Boolean
        'Ändern
        Dim mysql As String
        Dim myWWW As New WWW
        Dim myoleDBCommand1 As OleDb.OleDbCommand

        On Error GoTo Err_

        Replace_Az(mWWW)

        mysql = "UPDATE WWW set WWportale = ?" &
                "  WHERE WWart = ? AND WWprojektnr = ? AND WWeinheitennr = ?"

        myoleDBCommand1 = New OleDb.OleDbCommand(mysql, gCnn)
        ' Order matters: the new WWportale value fills the first placeholder, then the three key
        ' values fill the WHERE clause.
        myoleDBCommand1.Parameters.AddWithValue("@WWportale", If(mWWW.WWportale, ""))
        myoleDBCommand1.Parameters.AddWithValue("@kWWart", If(mWWW.WWart, ""))
        myoleDBCommand1.Parameters.AddWithValue("@kWWprojektnr", mWWW.WWprojektnr)
        myoleDBCommand1.Parameters.AddWithValue("@kWWeinheitennr", If(mWWW.WWeinheitennr, ""))
        If Not syFunktionen.OleCommand(myoleDBCommand1, "WWW") Then Return False

        Return True

Err_:

        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update WWW_Portale")
        Return False

End Function

    ''' <summary>
    ''' Adds the passed record as a new row and returns True on success. It always assigns a fresh
    ''' WWguid, overwriting any value the record carried, and the caller's record keeps that new
    ''' GUID and the other in-place changes.
    ''' </summary>
    Function Insert_WWW(ByVal mWWW As WWW) As Boolean
        'Einfügen
        On Error GoTo Err_

        Dim mysql As String

        Replace_Az(mWWW)

        mWWW.WWguid = System.Guid.NewGuid.ToString

        If mWWW.WWhaus = "" Then
            mWWW.WWhaus = "0"
        End If

        ' The column list and the 24 placeholders must match AddWerte's order one for one; WWsort
        ' is the last column in both.
        mysql = "INSERT INTO WWW (WWart, WWprojektnr, WWeinheitennr, WWtext1, WWtext2, WWtext3, WWtext4, WWtext5, WWadnr, WWvktop, WWvktopz, WWvktg, WWvkcp, WWgeol, WWgeob, WWlink, WWlift, WWguid, WWstrasse, WWhnr, WWportale, WWbes, WWhaus, WWsort) " &
                "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        Dim myoleDBCommand1 As New OleDb.OleDbCommand(mysql, gCnn)
        AddWerte(myoleDBCommand1, mWWW)
        If Not syFunktionen.OleCommand(myoleDBCommand1, "WWW") Then Return False
        Return True

Err_:

        ' A duplicate key, as judged by syFunktionen.DupKeyError from the error text, gets its own
        ' message; any other error shows number and description. Both cases return False.
        If syFunktionen.DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, "Fehler in Insert WWW")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, vbCritical, "Fehler in Insert WWW")
        End If

        Return False

    End Function
    ''' <summary>
    ''' Returns the row with the given key as a new WWW, or Nothing when no row matches or an error
    ''' occurs, so a caller cannot tell the two apart from the return value alone; the error case
    ''' also shows a message box. Every column is copied through syFunktionen.CheckDBNull with the
    ''' target type, so database nulls reach the properties in the form that helper gives them.
    ''' </summary>
    Function Read_WWW(nWWart As String, nWWprojektnr As Long, nWWeinheitennr As String) As WWW
        'Lesen
        Dim myWWW As New WWW
        Dim mysql As String

        On Error GoTo Err_

        ' The project number is a Long and is written into the SQL text, so only the two string
        ' key parts are placeholders; the parameters below must fill them in the order WWart, then
        ' WWeinheitennr.
        mysql = "SELECT * FROM WWW WHERE WWart = ? AND WWprojektnr = " & nWWprojektnr & " AND WWeinheitennr = ?"

        Dim myoleDBCommand1 As New OleDb.OleDbCommand(mysql, gCnn)
        myoleDBCommand1.Parameters.AddWithValue("@WWart", If(nWWart, ""))
        myoleDBCommand1.Parameters.AddWithValue("@WWeinheitennr", If(nWWeinheitennr, ""))
        Dim myoleDBReader1 As OleDb.OleDbDataReader = Nothing
        myoleDBReader1 = myoleDBCommand1.ExecuteReader
        ' Only one Read is done, so if several rows matched only the first is used; HasRows then
        ' tells whether any row came back at all.
        myoleDBReader1.Read()

        If myoleDBReader1.HasRows Then
            myWWW.WWart = syFunktionen.CheckDBNull(myoleDBReader1("WWart"), syKonstanten.enumObjectType.StrType)
            myWWW.WWprojektnr = syFunktionen.CheckDBNull(myoleDBReader1("WWprojektnr"), syKonstanten.enumObjectType.LngType)
            myWWW.WWeinheitennr = syFunktionen.CheckDBNull(myoleDBReader1("WWeinheitennr"), syKonstanten.enumObjectType.StrType)
            myWWW.WWtext1 = syFunktionen.CheckDBNull(myoleDBReader1("WWtext1"), syKonstanten.enumObjectType.StrType)
            myWWW.WWtext2 = syFunktionen.CheckDBNull(myoleDBReader1("WWtext2"), syKonstanten.enumObjectType.StrType)
            myWWW.WWtext3 = syFunktionen.CheckDBNull(myoleDBReader1("WWtext3"), syKonstanten.enumObjectType.StrType)
            myWWW.WWtext4 = syFunktionen.CheckDBNull(myoleDBReader1("WWtext4"), syKonstanten.enumObjectType.StrType)
            myWWW.WWtext5 = syFunktionen.CheckDBNull(myoleDBReader1("WWtext5"), syKonstanten.enumObjectType.StrType)
            myWWW.WWsort = syFunktionen.CheckDBNull(myoleDBReader1("WWsort"), syKonstanten.enumObjectType.LngType)
            myWWW.WWadnr = syFunktionen.CheckDBNull(myoleDBReader1("WWadnr"), syKonstanten.enumObjectType.LngType)
            myWWW.WWvktop = syFunktionen.CheckDBNull(myoleDBReader1("WWvktop"), syKonstanten.enumObjectType.StrType)
            myWWW.WWvktopz = syFunktionen.CheckDBNull(myoleDBReader1("WWvktopz"), syKonstanten.enumObjectType.decType)
            myWWW.WWvktg = syFunktionen.CheckDBNull(myoleDBReader1("WWvktg"), syKonstanten.enumObjectType.decType)
            myWWW.WWvkcp = syFunktionen.CheckDBNull(myoleDBReader1("WWvkcp"), syKonstanten.enumObjectType.decType)
            myWWW.WWgeol = syFunktionen.CheckDBNull(myoleDBReader1("WWgeol"), syKonstanten.enumObjectType.DblType)
            myWWW.WWgeob = syFunktionen.CheckDBNull(myoleDBReader1("WWgeob"), syKonstanten.enumObjectType.DblType)
            myWWW.WWlink = syFunktionen.CheckDBNull(myoleDBReader1("WWlink"), syKonstanten.enumObjectType.StrType)
            myWWW.WWlift = syFunktionen.CheckDBNull(myoleDBReader1("WWlift"), syKonstanten.enumObjectType.StrType)
            myWWW.WWguid = syFunktionen.CheckDBNull(myoleDBReader1("WWguid"), syKonstanten.enumObjectType.StrType)
            myWWW.WWstrasse = syFunktionen.CheckDBNull(myoleDBReader1("WWstrasse"), syKonstanten.enumObjectType.StrType)
            myWWW.WWhnr = syFunktionen.CheckDBNull(myoleDBReader1("WWhnr"), syKonstanten.enumObjectType.StrType)
            myWWW.WWportale = syFunktionen.CheckDBNull(myoleDBReader1("WWportale"), syKonstanten.enumObjectType.StrType)
            myWWW.WWbes = syFunktionen.CheckDBNull(myoleDBReader1("WWbes"), syKonstanten.enumObjectType.StrType)
            myWWW.WWhaus = syFunktionen.CheckDBNull(myoleDBReader1("WWhaus"), syKonstanten.enumObjectType.StrType)

        Else

            myWWW = Nothing

        End If

        ' The reader is closed on both the found and the not-found path before returning; the
        ' error path below closes it only if it was opened and is still open.
        myoleDBReader1.Close()

        Return myWWW

Err_:

        If myoleDBReader1 IsNot Nothing AndAlso Not myoleDBReader1.IsClosed Then myoleDBReader1.Close()
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Read_WWW")
        Return Nothing

    End Function
    ''' <summary>
    ''' Looks up a row by its GUID, restricted to rows with WWart 'T', and fills a new WWW the same
    ''' way as the key-based overload. It returns Nothing when no such row exists or on error, so a
    ''' GUID belonging to a row with another WWart is not found.
    ''' </summary>
    Function Read_WWW(nWWguid As String) As WWW
        'Lesen
        Dim myWWW As New WWW
        Dim mysql As String

        On Error GoTo Err_

        mysql = "SELECT * FROM WWW WHERE WWart = 'T' AND WWguid = ?"

        Dim myoleDBCommand1 As New OleDb.OleDbCommand(mysql, gCnn)
        myoleDBCommand1.Parameters.AddWithValue("@WWguid", If(nWWguid, ""))
        Dim myoleDBReader1 As OleDb.OleDbDataReader = Nothing
        myoleDBReader1 = myoleDBCommand1.ExecuteReader
        myoleDBReader1.Read()

        If myoleDBReader1.HasRows Then
            myWWW.WWart = syFunktionen.CheckDBNull(myoleDBReader1("WWart"), syKonstanten.enumObjectType.StrType)
            myWWW.WWprojektnr = syFunktionen.CheckDBNull(myoleDBReader1("WWprojektnr"), syKonstanten.enumObjectType.LngType)
            myWWW.WWeinheitennr = syFunktionen.CheckDBNull(myoleDBReader1("WWeinheitennr"), syKonstanten.enumObjectType.StrType)
            myWWW.WWtext1 = syFunktionen.CheckDBNull(myoleDBReader1("WWtext1"), syKonstanten.enumObjectType.StrType)
            myWWW.WWtext2 = syFunktionen.CheckDBNull(myoleDBReader1("WWtext2"), syKonstanten.enumObjectType.StrType)
            myWWW.WWtext3 = syFunktionen.CheckDBNull(myoleDBReader1("WWtext3"), syKonstanten.enumObjectType.StrType)
            myWWW.WWtext4 = syFunktionen.CheckDBNull(myoleDBReader1("WWtext4"), syKonstanten.enumObjectType.StrType)
            myWWW.WWtext5 = syFunktionen.CheckDBNull(myoleDBReader1("WWtext5"), syKonstanten.enumObjectType.StrType)
            myWWW.WWsort = syFunktionen.CheckDBNull(myoleDBReader1("WWsort"), syKonstanten.enumObjectType.LngType)
            myWWW.WWadnr = syFunktionen.CheckDBNull(myoleDBReader1("WWadnr"), syKonstanten.enumObjectType.LngType)
            myWWW.WWvktop = syFunktionen.CheckDBNull(myoleDBReader1("WWvktop"), syKonstanten.enumObjectType.StrType)
            myWWW.WWvktopz = syFunktionen.CheckDBNull(myoleDBReader1("WWvktopz"), syKonstanten.enumObjectType.decType)
            myWWW.WWvktg = syFunktionen.CheckDBNull(myoleDBReader1("WWvktg"), syKonstanten.enumObjectType.decType)
            myWWW.WWvkcp = syFunktionen.CheckDBNull(myoleDBReader1("WWvkcp"), syKonstanten.enumObjectType.decType)
            myWWW.WWgeol = syFunktionen.CheckDBNull(myoleDBReader1("WWgeol"), syKonstanten.enumObjectType.DblType)
            myWWW.WWgeob = syFunktionen.CheckDBNull(myoleDBReader1("WWgeob"), syKonstanten.enumObjectType.DblType)
            myWWW.WWlink = syFunktionen.CheckDBNull(myoleDBReader1("WWlink"), syKonstanten.enumObjectType.StrType)
            myWWW.WWlift = syFunktionen.CheckDBNull(myoleDBReader1("WWlift"), syKonstanten.enumObjectType.StrType)
            myWWW.WWguid = syFunktionen.CheckDBNull(myoleDBReader1("WWguid"), syKonstanten.enumObjectType.StrType)
            myWWW.WWstrasse = syFunktionen.CheckDBNull(myoleDBReader1("WWstrasse"), syKonstanten.enumObjectType.StrType)
            myWWW.WWhnr = syFunktionen.CheckDBNull(myoleDBReader1("WWhnr"), syKonstanten.enumObjectType.StrType)
            myWWW.WWportale = syFunktionen.CheckDBNull(myoleDBReader1("WWportale"), syKonstanten.enumObjectType.StrType)
            myWWW.WWbes = syFunktionen.CheckDBNull(myoleDBReader1("WWbes"), syKonstanten.enumObjectType.StrType)
            myWWW.WWhaus = syFunktionen.CheckDBNull(myoleDBReader1("WWhaus"), syKonstanten.enumObjectType.StrType)
        Else

            myWWW = Nothing

        End If

        myoleDBReader1.Close()

        Return myWWW

Err_:

        If myoleDBReader1 IsNot Nothing AndAlso Not myoleDBReader1.IsClosed Then myoleDBReader1.Close()
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Read_WWW")
        Return Nothing

    End Function
    ''' <summary>
    ''' Makes sure the unit nTOP has a 'T' row: it loads the existing one or starts a new record,
    ''' fills WWtext1 with a generated title only when it is empty, sets WWvktop to nWWvktop and
    ''' then inserts or updates. The results of Insert_WWW and Update_WWW are not checked, so
    ''' failures surface only through their message boxes. Since Read_WWW also returns Nothing after
    ''' an error, that case takes the insert path too.
    ''' </summary>
    Sub Init_WWW(nTOP As TOPS, nWWvktop As String)

        ' This instance only serves to call Read_WWW; the next line replaces it with the result.
        Dim myWWW As New WWW
        Dim minsert As Boolean

        myWWW = myWWW.Read_WWW("T", nTOP.TOPprojektnr, nTOP.TOPeinheitennr)

        If myWWW Is Nothing Then
            myWWW = New WWW
            minsert = True
        End If

        ' A stored title is never overwritten; a Nothing WWtext1 also counts as empty here.
        If myWWW.WWtext1 = "" Then
            Dim mbez As String
            ' Units of kind 'W' get a composed title: the room count first, then one kind word
            ' chosen in the priority order garden, attic floor, terrace, else plain Wohnung.
            ' Example: 3 rooms, no garden and floor code DG give "3-Zimmer Dachgeschosswohnung".
            If nTOP.TOPeinheitenart = "W" Then
                If nTOP.TOPzimmer > 0 Then
                    ' Ceiling equals Floor only for whole numbers, so 3 is formatted as "3-Zimmer"
                    ' and 2.5 with one decimal as "2.5-Zimmer", with the decimal separator of the
                    ' current culture. mbez starts as Nothing, and concatenating Nothing yields
                    ' just the added text.
                    If Math.Ceiling(nTOP.TOPzimmer) = Math.Floor(nTOP.TOPzimmer) Then
                        mbez = mbez & Format(nTOP.TOPzimmer, "#") & "-Zimmer"
                    Else
                        mbez = mbez & Format(nTOP.TOPzimmer, "#.0") & "-Zimmer"
                    End If
                End If
                If nTOP.TOPgarten > 0 Then
                    mbez = mbez & " Gartenwohnung"
                Else
                    ' The floor code is translated through LadeCodebezeichnung under GESCHOSS, and
                    ' only the result "DG" selects the attic wording; a garden takes precedence
                    ' over it.
                    If LadeCodebezeichnung("GESCHOSS", nTOP.TOPgeschoss, "A") = "DG" Then
                        mbez = mbez & " Dachgeschosswohnung"
                    Else
                        If nTOP.TOPterasse > 0 Then
                            mbez = mbez & " Terrassenwohnung"
                        Else
                            mbez = mbez & " Wohnung"
                        End If
                    End If
                End If

            Else
                ' Other unit kinds take their title from LadeCodebezeichnung under EINHEITENART,
                ' without any room count.
                mbez = LadeCodebezeichnung("EINHEITENART", nTOP.TOPeinheitenart, "A")
            End If
            ' Trim removes the leading space left when no room count was added, e.g. zero rooms
            ' with a garden for unit 5 give "Gartenwohnung (Top 5)".
            myWWW.WWtext1 = Trim(mbez) & " (Top " & nTOP.TOPeinheitennr & ")"
        End If

        ' Only a new record gets its key fields set here; an existing record keeps the key it was
        ' read with, so Update_WWW finds the same row. Both paths set WWvktop.
        If minsert Then
            myWWW.WWart = "T"
            myWWW.WWprojektnr = nTOP.TOPprojektnr
            myWWW.WWeinheitennr = nTOP.TOPeinheitennr
            myWWW.WWvktop = nWWvktop
            myWWW.Insert_WWW(myWWW)
        Else
            myWWW.WWvktop = nWWvktop
            myWWW.Update_WWW(myWWW)
        End If

    End Sub
    ''' <summary>
    ''' Adds the 24 column values in the fixed order shared by the INSERT column list and the UPDATE
    ''' SET list; OleDb ignores the names, so only the order counts. String values that are Nothing
    ''' are sent as empty strings, while numeric values go in unchanged.
    ''' </summary>
    Private Sub AddWerte(ByVal nCommand As OleDb.OleDbCommand, ByVal mWWW As WWW)

        With nCommand.Parameters
            .AddWithValue("@WWart", If(mWWW.WWart, ""))
            .AddWithValue("@WWprojektnr", mWWW.WWprojektnr)
            .AddWithValue("@WWeinheitennr", If(mWWW.WWeinheitennr, ""))
            .AddWithValue("@WWtext1", If(mWWW.WWtext1, ""))
            .AddWithValue("@WWtext2", If(mWWW.WWtext2, ""))
            .AddWithValue("@WWtext3", If(mWWW.WWtext3, ""))
            .AddWithValue("@WWtext4", If(mWWW.WWtext4, ""))
            .AddWithValue("@WWtext5", If(mWWW.WWtext5, ""))
            .AddWithValue("@WWadnr", mWWW.WWadnr)
            .AddWithValue("@WWvktop", If(mWWW.WWvktop, ""))
            .AddWithValue("@WWvktopz", mWWW.WWvktopz)
            .AddWithValue("@WWvktg", mWWW.WWvktg)
            .AddWithValue("@WWvkcp", mWWW.WWvkcp)
            .AddWithValue("@WWgeol", mWWW.WWgeol)
            .AddWithValue("@WWgeob", mWWW.WWgeob)
            .AddWithValue("@WWlink", If(mWWW.WWlink, ""))
            .AddWithValue("@WWlift", If(mWWW.WWlift, ""))
            .AddWithValue("@WWguid", If(mWWW.WWguid, ""))
            .AddWithValue("@WWstrasse", If(mWWW.WWstrasse, ""))
            .AddWithValue("@WWhnr", If(mWWW.WWhnr, ""))
            .AddWithValue("@WWportale", If(mWWW.WWportale, ""))
            .AddWithValue("@WWbes", If(mWWW.WWbes, ""))
            .AddWithValue("@WWhaus", If(mWWW.WWhaus, ""))
            .AddWithValue("@WWsort", mWWW.WWsort)
        End With

    End Sub
    ''' <summary>
    ''' Replaces every double quote in WWtext1 to WWtext5 with a single quote, e.g. Haus "Sonne"
    ''' becomes Haus 'Sonne'. It changes the passed record itself, so callers can ignore the
    ''' returned reference; the other string fields are left untouched.
    ''' </summary>
    Private Function Replace_Az(ByVal mWWW As WWW) As WWW

        mWWW.WWtext1 = Replace(mWWW.WWtext1, Chr(34), "'")
        mWWW.WWtext2 = Replace(mWWW.WWtext2, Chr(34), "'")
        mWWW.WWtext3 = Replace(mWWW.WWtext3, Chr(34), "'")
        mWWW.WWtext4 = Replace(mWWW.WWtext4, Chr(34), "'")
        mWWW.WWtext5 = Replace(mWWW.WWtext5, Chr(34), "'")

        Return mWWW

    End Function
    ''' <summary>
    ''' Part of the row key; the GUID lookup and Init_WWW deal only with rows whose value is 'T'.
    ''' </summary>
    Public Property WWart() As String
        Get
            WWart = mWWart
        End Get
        Set(ByVal Value As String)
            mWWart = Value
        End Set
    End Property

    Public Property WWprojektnr() As Long
        Get
            WWprojektnr = mWWprojektnr
        End Get
        Set(ByVal Value As Long)
            mWWprojektnr = Value
        End Set
    End Property

    Public Property WWeinheitennr() As String
        Get
            WWeinheitennr = mWWeinheitennr
        End Get
        Set(ByVal Value As String)
            mWWeinheitennr = Value
        End Set
    End Property

    Public Property WWtext1() As String
        Get
            WWtext1 = mWWtext1
        End Get
        Set(ByVal Value As String)
            mWWtext1 = Value
        End Set
    End Property

    Public Property WWtext2() As String
        Get
            WWtext2 = mWWtext2
        End Get
        Set(ByVal Value As String)
            mWWtext2 = Value
        End Set
    End Property

    Public Property WWtext3() As String
        Get
            WWtext3 = mWWtext3
        End Get
        Set(ByVal Value As String)
            mWWtext3 = Value
        End Set
    End Property

    Public Property WWtext4() As String
        Get
            WWtext4 = mWWtext4
        End Get
        Set(ByVal Value As String)
            mWWtext4 = Value
        End Set
    End Property

    Public Property WWtext5() As String
        Get
            WWtext5 = mWWtext5
        End Get
        Set(ByVal Value As String)
            mWWtext5 = Value
        End Set
    End Property

    Public Property WWsort() As Long
        Get
            WWsort = mWWsort
        End Get
        Set(ByVal Value As Long)
            mWWsort = Value
        End Set
    End Property

    Public Property WWadnr() As Long
        Get
            WWadnr = mWWadnr
        End Get
        Set(ByVal Value As Long)
            mWWadnr = Value
        End Set
    End Property

    Public Property WWvktop() As String
        Get
            WWvktop = mWWvktop
        End Get
        Set(ByVal Value As String)
            mWWvktop = Value
        End Set
    End Property

    Public Property WWvktopz() As Decimal
        Get
            WWvktopz = mWWvktopz
        End Get
        Set(ByVal Value As Decimal)
            mWWvktopz = Value
        End Set
    End Property

    Public Property WWvktg() As Decimal
        Get
            WWvktg = mWWvktg
        End Get
        Set(ByVal Value As Decimal)
            mWWvktg = Value
        End Set
    End Property

    Public Property WWvkcp() As Decimal
        Get
            WWvkcp = mWWvkcp
        End Get
        Set(ByVal Value As Decimal)
            mWWvkcp = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by a Decimal field, so values are converted on each get and set; Read_WWW loads it
    ''' from the database as Double via CheckDBNull.
    ''' </summary>
    Public Property WWgeol() As Double
        Get
            WWgeol = mWWgeol
        End Get
        Set(ByVal Value As Double)
            mWWgeol = Value
        End Set
    End Property

    Public Property WWgeob() As Double
        Get
            WWgeob = mWWgeob
        End Get
        Set(ByVal Value As Double)
            mWWgeob = Value
        End Set
    End Property

    Public Property WWlink() As String
        Get
            WWlink = mWWlink
        End Get
        Set(ByVal Value As String)
            mWWlink = Value
        End Set
    End Property

    ''' <summary>
    ''' The only column that Update_WWW_Portale writes.
    ''' </summary>
    Public Property WWportale() As String
        Get
            WWportale = mWWportale
        End Get
        Set(ByVal Value As String)
            mWWportale = Value
        End Set
    End Property

    Public Property WWlift() As String
        Get
            WWlift = mWWlift
        End Get
        Set(ByVal Value As String)
            mWWlift = Value
        End Set
    End Property

    ''' <summary>
    ''' Set to a new GUID by Insert_WWW on every insert and by Update_WWW only when empty;
    ''' Read_WWW(nWWguid) searches by it.
    ''' </summary>
    Public Property WWguid() As String
        Get
            WWguid = mWWguid
        End Get
        Set(ByVal Value As String)
            mWWguid = Value
        End Set
    End Property

    Public Property WWstrasse() As String
        Get
            WWstrasse = mWWstrasse
        End Get
        Set(ByVal Value As String)
            mWWstrasse = Value
        End Set
    End Property

    Public Property WWhnr() As String
        Get
            WWhnr = mWWhnr
        End Get
        Set(ByVal Value As String)
            mWWhnr = Value
        End Set
    End Property

    Public Property WWbes() As String
        Get
            WWbes = mWWbes
        End Get
        Set(ByVal Value As String)
            mWWbes = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as "0" instead of an empty string by both Insert_WWW and Update_WWW.
    ''' </summary>
    Public Property WWhaus() As String
        Get
            WWhaus = mWWhaus
        End Get
        Set(ByVal Value As String)
            mWWhaus = Value
        End Set
    End Property

End Class
