' Stores DOK_GF rows, keyed by the pair DGFgfnummer and DGFstoreid, through the shared OleDb
' connection gCnn. The same class is also the record object those methods take and return.
' Insert_DOK_GF and Update_DOK_GF first force DGFloek to either "*" or a single blank, then pass
' the object through Replace_Az before binding parameters. Update_DOK_GF also reads the stored row
' first and stops if CheckAEDA rejects the caller's DGFaeda. A successful insert or delete is
' followed by a call to GFALL.Update_GFALL_Docs with +1 or -1 for the same DGFgfnummer, and each
' public method shows runtime errors in a message box and returns False or Nothing instead of
' throwing.
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class DOK_GF
    ''' <summary>
    ''' Returns True only when OleCommand reports success. mDOK_GF is late bound, so any object that
    ''' exposes DGFgfnummer and DGFstoreid can be passed.
    ''' </summary>
    Public Function Delete_DOK_GF(ByVal mDOK_GF As Object) As Boolean
        On Error GoTo L0

        'Datensatz löschen
        Dim MyCommand As OleDbCommand = New OleDbCommand("DELETE FROM DOK_GF WHERE DGFgfnummer = ? AND DGFstoreid = ?", gCnn)
        ' OleDb binds ? placeholders by position, so these two lines must stay in the same order
        ' as the WHERE clause.
        MyCommand.Parameters.AddWithValue("?", mDOK_GF.DGFgfnummer)
        MyCommand.Parameters.AddWithValue("?", mDOK_GF.DGFstoreid)

        If Not OleCommand(MyCommand, "DOK_GF") Then
            Return False
        End If

        ' Runs only after OleCommand succeeded and passes -1, matching the +1 that Insert_DOK_GF
        ' sends for the same DGFgfnummer.
        Call GFALL.Update_GFALL_Docs(mDOK_GF.DGFgfnummer, -1)

        Return True
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_DOK_GF")

        Return False
    End Function

    ''' <summary>
    ''' The key columns are set to the same values used in WHERE, so the key itself never changes.
    ''' DGFaeda and DGFaeuser are stamped here, while DGFerda and DGFeruser are written back from
    ''' the caller's object, so they must already be filled in.
    ''' </summary>
    Public Function Update_DOK_GF(ByVal mDOK_GF As Object) As Boolean
        'Datensatz vorher lesen
        Dim tDOK_GF As New DOK_GF

        On Error GoTo L0

        ' Reads the stored row before any field of mDOK_GF is altered, so CheckAEDA compares the
        ' database value with the DGFaeda the caller holds.
        tDOK_GF = tDOK_GF.Read_DOK_GF(mDOK_GF.DGFgfnummer, mDOK_GF.DGFstoreid)

        'Prüfen, ob AEDA abweicht
        If Not CheckAEDA(tDOK_GF.mDGFaeda, mDOK_GF.DGFaeda) Then
            ' When the check is rejected, False is returned and nothing is written.
            Return False
        End If

        'Leeren Text mit einem Blank auffüllen, da midestens ein Steuerzeichen übertragen werden muss!
        If mDOK_GF.DGFloek <> "*" Then
            ' Only the exact value "*" survives; any other text, for example "" or "x", is sent as
            ' a single blank.
            mDOK_GF.DGFloek = " "
        End If

        'Platzhalter ersetzen
        Replace_Az(mDOK_GF)

        'Command erzeugen
        Dim MyCommand As OleDbCommand = New OleDbCommand("UPDATE" & _
                                 " DOK_GF set DGFgfnummer = ?, " & _
                                 "DGFstoreid = ?, " & _
                                 "DGFloek = ?, " & _
                                 "DGFaeda = ?, " & _
                                 "DGFaeuser = ?, " & _
                                 "DGFerda = ?, " & _
                                 "DGFeruser = ? " & _
                                 " WHERE DGFgfnummer = ?" & _
                                 " AND DGFstoreid = ?", gCnn)
        ' Parameter order must follow the placeholders: first the seven SET values, then the two
        ' key values for WHERE.
        MyCommand.Parameters.AddWithValue("?", mDOK_GF.DGFgfnummer)
        MyCommand.Parameters.AddWithValue("?", mDOK_GF.DGFstoreid)
        MyCommand.Parameters.AddWithValue("?", "" & mDOK_GF.DGFloek)
        ' The stored DGFaeda becomes the current time, but mDOK_GF.DGFaeda keeps its old value, so
        ' after a successful update the object no longer matches the row.
        MyCommand.Parameters.Add("?", OleDbType.Date).Value = Now()
        MyCommand.Parameters.AddWithValue("?", "" & gWinUser)
        MyCommand.Parameters.Add("?", OleDbType.Date).Value = mDOK_GF.DGFerda
        MyCommand.Parameters.AddWithValue("?", "" & mDOK_GF.DGFeruser)
        MyCommand.Parameters.AddWithValue("?", mDOK_GF.DGFgfnummer)
        MyCommand.Parameters.AddWithValue("?", mDOK_GF.DGFstoreid)

        If Not OleCommand(MyCommand, "DOK_GF") Then
            Return False
        End If

        Return True
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update DOK_GF")

        Return False
    End Function

    ''' <summary>
    ''' Stamps both the creation and change columns with Now() and gWinUser, ignoring whatever
    ''' DGFaeda, DGFaeuser, DGFerda and DGFeruser the caller set.
    ''' </summary>
    Public Function Insert_DOK_GF(ByVal mDOK_GF As Object) As Boolean
        On Error GoTo L0


        'Leeren Text mit einem Blank auffüllen, da midestens ein Steuerzeichen übertragen werden muss!
        If mDOK_GF.DGFloek <> "*" Then
            mDOK_GF.DGFloek = " "
        End If


        'Platzhalter ersetzen
        Replace_Az(mDOK_GF)

        'Command erzeugen
        Dim MyCommand As OleDbCommand = New OleDbCommand("INSERT INTO DOK_GF (" & _
                                            "DGFgfnummer, " & _
                                            "DGFstoreid, " & _
                                            "DGFloek, " & _
                                            "DGFaeda, " & _
                                            "DGFaeuser, " & _
                                            "DGFerda, " & _
                                            "DGFeruser) VALUES (?, ?, ?, ?, ?, ?, ?)", gCnn)
        MyCommand.Parameters.AddWithValue("?", mDOK_GF.DGFgfnummer)
        MyCommand.Parameters.AddWithValue("?", mDOK_GF.DGFstoreid)
        MyCommand.Parameters.AddWithValue("?", "" & mDOK_GF.DGFloek)
        MyCommand.Parameters.Add("?", OleDbType.Date).Value = Now()
        MyCommand.Parameters.AddWithValue("?", "" & gWinUser)
        ' Now() is called a second time here, so DGFerda can differ from DGFaeda by the time
        ' between the two calls.
        MyCommand.Parameters.Add("?", OleDbType.Date).Value = Now()
        MyCommand.Parameters.AddWithValue("?", "" & gWinUser)

        If Not OleCommand(MyCommand, "DOK_GF") Then
            Return False
        End If

        ' Runs only after a successful insert, so a duplicate key, which jumps to L0, never sends
        ' the +1.
        Call GFALL.Update_GFALL_Docs(mDOK_GF.DGFgfnummer, 1)

        Return True
L0:
        ' DupKeyError looks only at the error text to choose between the duplicate-key message and
        ' the generic one; both paths return False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert DOK_GF")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert DOK_GF")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns a new DOK_GF filled from the first matching row, or Nothing when no row matches or
    ''' an error occurs.
    ''' </summary>
    Public Function Read_DOK_GF(ByVal nDGFgfnummer As Long, ByVal nDGFstoreid As Long) As DOK_GF
        Dim tDOK_GF As New DOK_GF

        On Error GoTo L0

        'Abfragestring zusammensetzen
        Dim AbfrageString As String = "SELECT * FROM DOK_GF WHERE DGFgfnummer = " & nDGFgfnummer & " AND DGFstoreid = " & nDGFstoreid

        'Erzeugt einen OleDbCommand bezüglich der SQL-Abfragezeichenfolge
        'und der Verbindung mit der Datenquelle
        Dim MyCommand As New OleDbCommand(AbfrageString, gCnn)

        'Führt die Abfrage durch und erzeugt ein Objekt
        Dim MyReader As OleDbDataReader = MyCommand.ExecuteReader()


        ' Read moves to the first row; HasRows then tells whether the query returned anything, and
        ' any further matching rows are ignored.
        MyReader.Read()
        If MyReader.HasRows Then
            ' Each column goes through CheckDBNull with the enumObjectType that matches the
            ' property's type: LongType, StrType or DateTimeType.
            tDOK_GF.DGFgfnummer = CheckDBNull(MyReader.Item("DGFgfnummer"), enumObjectType.LongType)
            tDOK_GF.DGFstoreid = CheckDBNull(MyReader.Item("DGFstoreid"), enumObjectType.LongType)
            tDOK_GF.DGFloek = CheckDBNull(MyReader.Item("DGFloek"), enumObjectType.StrType)
            tDOK_GF.DGFaeda = CheckDBNull(MyReader.Item("DGFaeda"), enumObjectType.DateTimeType)
            tDOK_GF.DGFaeuser = CheckDBNull(MyReader.Item("DGFaeuser"), enumObjectType.StrType)
            tDOK_GF.DGFerda = CheckDBNull(MyReader.Item("DGFerda"), enumObjectType.DateTimeType)
            tDOK_GF.DGFeruser = CheckDBNull(MyReader.Item("DGFeruser"), enumObjectType.StrType)
        Else
            tDOK_GF = Nothing
        End If

        MyReader.Close()

        Return tDOK_GF
L0:
        ' MyReader is still Nothing if the error came from building the command or from
        ' ExecuteReader, so it is checked before closing.
        If MyReader IsNot Nothing AndAlso Not MyReader.IsClosed Then MyReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_DOK_GF")

        Return Nothing
    End Function

    ''' <summary>
    ''' Changes the caller's object in place: each double quote in DGFloek, DGFaeuser and DGFeruser
    ''' becomes a single quote, so ab"c becomes ab'c.
    ''' </summary>
    Private Function Replace_Az(ByVal mDOK_GF As Object) As DOK_GF
        mDOK_GF.DGFloek = Replace(mDOK_GF.DGFloek, """", "'")
        mDOK_GF.DGFaeuser = Replace(mDOK_GF.DGFaeuser, """", "'")
        mDOK_GF.DGFeruser = Replace(mDOK_GF.DGFeruser, """", "'")

        Return mDOK_GF
    End Function

    ''' <summary>
    ''' Backing fields for the seven DOK_GF columns, in the same order as the INSERT column list.
    ''' </summary>
    Private mDGFgfnummer As Long
    Private mDGFstoreid As Long
    Private mDGFloek As String
    Private mDGFaeda As Date
    Private mDGFaeuser As String
    Private mDGFerda As Date
    Private mDGFeruser As String

    Public Property DGFgfnummer() As Long
        Get
            Return mDGFgfnummer
        End Get
        Set(ByVal value As Long)
            mDGFgfnummer = value
        End Set
    End Property

    Public Property DGFstoreid() As Long
        Get
            Return mDGFstoreid
        End Get
        Set(ByVal value As Long)
            mDGFstoreid = value
        End Set
    End Property

    Public Property DGFloek() As String
        Get
            Return mDGFloek
        End Get
        Set(ByVal value As String)
            mDGFloek = value
        End Set
    End Property

    Public Property DGFaeda() As Date
        Get
            Return mDGFaeda
        End Get
        Set(ByVal value As Date)
            mDGFaeda = value
        End Set
    End Property

    Public Property DGFaeuser() As String
        Get
            Return mDGFaeuser
        End Get
        Set(ByVal value As String)
            mDGFaeuser = value
        End Set
    End Property

    Public Property DGFerda() As Date
        Get
            Return mDGFerda
        End Get
        Set(ByVal value As Date)
            mDGFerda = value
        End Set
    End Property

    Public Property DGFeruser() As String
        Get
            Return mDGFeruser
        End Get
        Set(ByVal value As String)
            mDGFeruser = value
        End Set
    End Property

    ''' <summary>
    ''' _STtitel and _STdescription are not read or written by any database method in this class.
    ''' </summary>
    Private m_STtitel As String
    Public Property _STtitel() As String
        Get
            Return m_STtitel
        End Get
        Set(ByVal value As String)
            m_STtitel = value
        End Set
    End Property

    Private m_STdescription As String
    Public Property _STdescription() As String
        Get
            Return m_STdescription
        End Get
        Set(ByVal value As String)
            m_STdescription = value
        End Set
    End Property

End Class
