' Maps one row of the KAMPR table to an object and reads, inserts, updates and logically deletes
' such rows over the shared OleDb connection gCnn, always addressing a row by the pair KPRkid and
' KPRid. The write methods build their SQL as text: numbers and dates are concatenated between gAZ
' delimiters, while text values go through TextParam, which queues the value and returns a ?
' placeholder. AddTextParams then binds that queue to the command in the same order, because OleDb
' matches ? parameters by position. Update_KAMPR calls Read_KAMPR first and lets CheckAEDA veto
' the write, and both Update_KAMPR and Insert_KAMPR run Replace_Az on the passed object before
' building their SQL. Failures end in a message box and a False or Nothing result.
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class KAMPR
    ''' <summary>
    ''' KPRkid and KPRid together identify a row; every WHERE clause in this class and the lookup in
    ''' Read_KAMPR use both of them.
    ''' </summary>
    Private mKPRkid As Long ' *
    Private mKPRid As Long ' *
    Private mKPRtyp As String
    Private mKPRdatum As Date
    Private mKPRmailtel As String
    Private mKPRadnr As Long
    Private mKPRname As String
    Private mKPRtext As String
    Private mKPRbemerkungen As String
    Private mKPRgfnummer As Long
    Private mKPRuser As String
    Private mKPRstatus As String
    ''' <summary>
    ''' Update_KAMPR compares the stored change time with this value through CheckAEDA before
    ''' writing. Delete_KAMPR, Update_KAMPR and Insert_KAMPR write Now to the database column but
    ''' leave this field of the object unchanged.
    ''' </summary>
    Private mKPRaeda As Date
    Private mKPRaeuser As String
    ''' <summary>
    ''' Insert_KAMPR writes Now for the creation time, but Update_KAMPR writes this field back as it
    ''' is, so an object passed to Update_KAMPR must carry the value read from the row.
    ''' </summary>
    Private mKPRerda As Date
    Private mKPReruser As String
    Private mKPRherkunft As String
    Private mKPRxml As String
    Private mKPRmailbody As String
    Private mKPRprojektnr As Long
    Private mKPReinheitennr As String
    Private mKPRbereich As String
    Private mKPRart As String

    Private m_PJkurzzeichen As String   'Property: PJkurzzeichen
    Private m_PJname As String          'Property: PJname


    ''' <summary>
    ''' Logically deletes a row by setting KPRstatus to the text '2' and stamping KPRaeda with Now
    ''' and KPRaeuser with gWinUser. Only the key of the argument is used, not the instance the
    ''' method is called on. The result is whatever OleCommand reports, and a runtime error leads to
    ''' a message box and False.
    ''' </summary>
    Public Function Delete_KAMPR(ByVal mKAMPR As KAMPR) As Boolean

        '######################################################
        'Setzt ein KAMPR-Kopf auf Status = 2 (und somit logisch gelöscht)
        '######################################################
        On Error GoTo Err_DeleteMakler

        Dim mySqlStr As String      'SQL-String
        Dim OLECmd As OleDbCommand  'OLE-Command für den Zugriff
        ' Collects text values in the order TextParam is called, which must be the order of the ?
        ' placeholders in the finished SQL string.
        Dim sqlParams As New List(Of String) 'Parameter für den SQL-String

        ' Only KPRaeuser goes through a parameter, so sqlParams ends up holding exactly one value.
        ' The Long keys and Now are concatenated as text, so the date's text form follows the
        ' current culture's conversion of Now.
        mySqlStr = "UPDATE KAMPR set KPRstatus = '2', " & _
                   "KPRaeda = " & gAZ & Now & gAZ & ", " & _
                    "KPRaeuser = " & TextParam(sqlParams, gWinUser) & _
                   " WHERE KPRkid = " & mKAMPR.KPRkid & _
                   " AND KPRid = " & mKAMPR.KPRid

        OLECmd = New OleDbCommand(mySqlStr, gCnn)
        ' Parameters are attached only after the whole string is built, because AddTextParams
        ' walks the complete queue once.
        AddTextParams(OLECmd, sqlParams)
        ' Both branches return, so the error label below is reached only when a runtime error
        ' jumps there.
        If OleCommand(OLECmd, "KAMPR") = False Then
            Return False
        Else
            Return True
        End If
Err_DeleteMakler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_KAMPR")
        Return False

    End Function
    ''' <summary>
    ''' Rewrites every column of the row from the passed object except KPRart, after a CheckAEDA
    ''' check against the row as currently stored. It returns False if that check fails, if
    ''' OleCommand fails or if any runtime error occurs.
    ''' </summary>
    Public Function Update_KAMPR(ByVal mKAMPR As KAMPR) As Boolean

        '######################################################
        'Update Eines KAMPR 
        'Replace des Sonderzeichens <"/>
        '######################################################
        On Error GoTo Err_Update_KAMPR

        Dim mySqlStr As String      'SQL-String
        Dim OLECmd As OleDbCommand  'OLE-Command für den Zugriff
        Dim rKAMPR As KAMPR = New KAMPR
        Dim sqlParams As New List(Of String) 'Parameter für den SQL-String

        ' If no row matches, Read_KAMPR returns Nothing, and reading rKAMPR.mKPRaeda then raises a
        ' runtime error that lands in Err_Update_KAMPR. The caller gets a message box and False.
        ' If Read_KAMPR itself failed, it has already shown its own message box, so a second one
        ' follows.
        rKAMPR = rKAMPR.Read_KAMPR(mKAMPR.KPRkid, mKAMPR.KPRid)

        ' The stored change time is passed first and the caller's second. Reading the private
        ' field of another instance is allowed because both are of this class. A False here stops
        ' before any SQL is built.
        If CheckAEDA(rKAMPR.mKPRaeda, mKAMPR.KPRaeda) = False Then
            Return False
        End If

        ' KAMPR is a class, so Replace_Az edits the caller's object in place. After this call
        ' mKAMPR's text fields carry the replaced characters even if the update later fails; the
        ' returned reference is not used.
        Replace_Az(mKAMPR)

        'Update String

        mySqlStr = "UPDATE KAMPR set KPRkid = " & gAZ & mKAMPR.KPRkid & gAZ & ", " & _
                                     "KPRid = " & gAZ & mKAMPR.KPRid & gAZ & ", " & _
                                     "KPRdatum = " & gAZ & mKAMPR.KPRdatum & gAZ & ", " & _
                                     "KPRtyp = " & TextParam(sqlParams, mKAMPR.KPRtyp) & ", " & _
                                     "KPRmailtel = " & TextParam(sqlParams, mKAMPR.KPRmailtel) & ", " & _
                                     "KPRadnr= " & gAZ & mKAMPR.KPRadnr & gAZ & ", " & _
                                     "KPRname = " & TextParam(sqlParams, mKAMPR.KPRname) & ", " & _
                                     "KPRtext= " & TextParam(sqlParams, mKAMPR.KPRtext) & ", " & _
                                     "KPRbemerkungen = " & TextParam(sqlParams, mKAMPR.KPRbemerkungen) & ", " & _
                                     "KPRgfnummer = " & gAZ & mKAMPR.KPRgfnummer & gAZ & ", " & _
                                     "KPRuser = " & TextParam(sqlParams, mKAMPR.KPRuser) & ", " & _
                                     "KPRstatus = " & TextParam(sqlParams, mKAMPR.KPRstatus) & ", " & _
                                     "KPRherkunft = " & TextParam(sqlParams, mKAMPR.KPRherkunft) & ", " & _
                                     "KPRxml = " & TextParam(sqlParams, mKAMPR.KPRxml) & ", " & _
                                     "KPRmailbody = " & TextParam(sqlParams, mKAMPR.KPRmailbody) & ", " & _
                                     "KPRprojektnr= " & gAZ & mKAMPR.KPRprojektnr & gAZ & ", " & _
                                     "KPReinheitennr = " & TextParam(sqlParams, mKAMPR.KPReinheitennr) & ", " & _
                                     "KPRbereich = " & TextParam(sqlParams, mKAMPR.KPRbereich) & ", " & _
                   "KPRaeda = " & gAZ & Now & gAZ & ", " & _
                                     "KPRaeuser = " & TextParam(sqlParams, gWinUser) & ", " & _
                                     "KPRerda = " & gAZ & mKAMPR.KPRerda & gAZ & ", " & _
                                     "KPReruser = " & TextParam(sqlParams, mKAMPR.KPReruser) & "  " & _
                            "WHERE KPRkid = " & mKAMPR.KPRkid & " AND KPRid = " & mKAMPR.KPRid

        OLECmd = New OleDbCommand(mySqlStr, gCnn)
        AddTextParams(OLECmd, sqlParams)
        If OleCommand(OLECmd, "KAMPR") = False Then
            Return False
        Else
            Return True
        End If
Err_Update_KAMPR:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update KAMPR")
        Return False

    End Function
    ''' <summary>
    ''' Writes only KPRgfnummer, KPRstatus, KPRaeda and KPRaeuser, taking the change time and user
    ''' from the object instead of Now and gWinUser. Unlike Update_KAMPR, it does no CheckAEDA check
    ''' and no Replace_Az.
    ''' </summary>
    Public Function Update_KAMPR_GF(ByVal mKAMPR As KAMPR) As Boolean

        '######################################################
        'Update Eines KAMPR 
        '######################################################
        On Error GoTo Err_Update_KAMPR_GF

        Dim mySqlStr As String      'SQL-String
        Dim OLECmd As OleDbCommand  'OLE-Command für den Zugriff
        Dim rKAMPR As KAMPR = New KAMPR
        Dim sqlParams As New List(Of String) 'Parameter für den SQL-String

        'Update String

        mySqlStr = "UPDATE KAMPR set KPRgfnummer = " & gAZ & mKAMPR.KPRgfnummer & gAZ & ", " & _
                                     "KPRstatus = " & TextParam(sqlParams, mKAMPR.KPRstatus) & ", " & _
                                     "KPRaeda = " & gAZ & mKAMPR.KPRaeda & gAZ & ", " & _
                                     "KPRaeuser = " & TextParam(sqlParams, mKAMPR.KPRaeuser) & "  " & _
                            "WHERE KPRkid = " & mKAMPR.KPRkid & " AND KPRid = " & mKAMPR.KPRid

        OLECmd = New OleDbCommand(mySqlStr, gCnn)
        AddTextParams(OLECmd, sqlParams)
        If OleCommand(OLECmd, "KAMPR") = False Then
            Return False
        Else
            Return True
        End If
Err_Update_KAMPR_GF:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update KAMPR GF")
        Return False

    End Function
    ''' <summary>
    ''' Inserts a new row with the keys the caller supplies; no key is generated here. Both the
    ''' change and the creation stamps are Now and gWinUser, so the object's KPRaeda, KPRaeuser,
    ''' KPRerda and KPReruser are not written. Errors are handled with Try/Catch rather than On
    ''' Error.
    ''' </summary>
    Public Function Insert_KAMPR(ByVal mKAMPR As KAMPR) As Boolean

        '######################################################
        'Einfügen eines KAMPR 
        '######################################################

        Dim sqlStr As String
        Dim sqlParams As New List(Of String)

        Dim OLECmd As OleDbCommand
        Try
            ' Edits the caller's object in place. This includes KPRaeuser and KPReruser, although
            ' the insert below does not use them.
            Replace_Az(mKAMPR)
            ' The 23 column names and the 23 values must stay in the same order. The 15 TextParam
            ' calls, from KPRtyp through the second gWinUser, give the 15 placeholders in
            ' sequence. Now is evaluated separately for KPRaeda and KPRerda.
            sqlStr = "INSERT INTO KAMPR (" & _
                "KPRkid, " & _
                "KPRid, " & _
                "KPRdatum, " & _
                "KPRtyp, " & _
                "KPRmailtel, " & _
                "KPRadnr, " & _
                "KPRname, " & _
                "KPRtext, " & _
                "KPRbemerkungen, " & _
                "KPRgfnummer, " & _
                "KPRuser, " & _
                "KPRstatus, " & _
                "KPRherkunft, " & _
                "KPRxml, " & _
                "KPRmailbody, " & _
                "KPRprojektnr, " & _
                "KPReinheitennr, " & _
                "KPRbereich, " & _
                "KPRart, " & _
                "KPRaeda, " & _
                "KPRaeuser, " & _
                "KPRerda, " & _
                "KPReruser" & _
                ") VALUES (" & _
                gAZ & mKAMPR.KPRkid & gAZ & ", " & _
                gAZ & mKAMPR.KPRid & gAZ & ", " & _
                gAZ & mKAMPR.KPRdatum & gAZ & ", " & _
                TextParam(sqlParams, mKAMPR.KPRtyp) & ", " & _
                TextParam(sqlParams, mKAMPR.KPRmailtel) & ", " & _
                gAZ & mKAMPR.KPRadnr & gAZ & ", " & _
                TextParam(sqlParams, mKAMPR.KPRname) & ", " & _
                TextParam(sqlParams, mKAMPR.KPRtext) & ", " & _
                TextParam(sqlParams, mKAMPR.KPRbemerkungen) & ", " & _
                gAZ & mKAMPR.KPRgfnummer & gAZ & ", " & _
                TextParam(sqlParams, mKAMPR.KPRuser) & ", " & _
                TextParam(sqlParams, mKAMPR.KPRstatus) & ", " & _
                TextParam(sqlParams, mKAMPR.KPRherkunft) & ", " & _
                TextParam(sqlParams, mKAMPR.KPRxml) & ", " & _
                TextParam(sqlParams, mKAMPR.KPRmailbody) & ", " & _
                gAZ & mKAMPR.KPRprojektnr & gAZ & ", " & _
                TextParam(sqlParams, mKAMPR.KPReinheitennr) & ", " & _
                TextParam(sqlParams, mKAMPR.KPRbereich) & ", " & _
                TextParam(sqlParams, mKAMPR.KPRart) & ", " & _
                gAZ & Now & gAZ & ", " & _
                TextParam(sqlParams, gWinUser) & ", " & _
                gAZ & Now & gAZ & ", " & _
                TextParam(sqlParams, gWinUser) & ")"

            OLECmd = New OleDbCommand(sqlStr, gCnn)
            AddTextParams(OLECmd, sqlParams)

            If OleCommand(OLECmd, "KAMPR") = False Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            ' The debug output is written first so the error is recorded even if showing the
            ' message box throws. The inner Try swallows such an exception so that False is still
            ' returned.
            Debug.WriteLine("Insert KAMPR: " & ex.ToString)
            Try
                MsgBox("Fehler: " & ex.ToString, MsgBoxStyle.Critical, "Fehler in Insert KAMPR")
            Catch

            End Try
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Returns a new, filled KAMPR for the key, or Nothing when no row matches or an error occurs;
    ''' the instance it is called on is not used. Both keys are Long, so the concatenated WHERE
    ''' clause holds only digits.
    ''' </summary>
    Public Function Read_KAMPR(ByVal nKPRkid As Long, ByVal nKPRid As Long) As KAMPR

        'Auslesen eines KAMPR aufgrund des Schlüssels
        On Error GoTo Err_Read_KAMPR

        Dim rKAMPR As New KAMPR 'KAMPR-Datensatz
        Dim mySqlStr As String  'SQL-String
        Dim OLECmd As OleDbCommand  'OLE-Command für den Datenzugriff
        Dim dbReader As OleDbDataReader = Nothing 'Datareader 

        mySqlStr = "SELECT * FROM KAMPR " & _
                    "WHERE KPRkid = " & nKPRkid & " AND KPRid = " & nKPRid

        OLECmd = New OleDbCommand(mySqlStr, gCnn)
        dbReader = OLECmd.ExecuteReader

        'Information auslesen
        dbReader.Read()

        With rKAMPR
            ' Read is called once, so only the first matching row is used. HasRows tells whether
            ' the result has any row at all, which decides between filling the object and
            ' returning Nothing.
            If dbReader.HasRows = True Then
                ' Each column is passed through CheckDBNull with the enumObjectType matching the
                ' property's type, so the column names here must match the table exactly.
                .KPRkid = CheckDBNull(dbReader("KPRkid"), enumObjectType.TypeLng)
                .KPRid = CheckDBNull(dbReader("KPRid"), enumObjectType.TypeLng)
                .KPRdatum = CheckDBNull(dbReader("KPRdatum"), enumObjectType.TypeDate)
                .KPRtyp = CheckDBNull(dbReader("KPRtyp"), enumObjectType.TypeStr)
                .KPRmailtel = CheckDBNull(dbReader("KPRmailtel"), enumObjectType.TypeStr)
                .KPRadnr = CheckDBNull(dbReader("KPRadnr"), enumObjectType.TypeLng)
                .KPRname = CheckDBNull(dbReader("KPRname"), enumObjectType.TypeStr)
                .KPRtext = CheckDBNull(dbReader("KPRtext"), enumObjectType.TypeStr)
                .KPRbemerkungen = CheckDBNull(dbReader("KPRbemerkungen"), enumObjectType.TypeStr)
                .KPRgfnummer = CheckDBNull(dbReader("KPRgfnummer"), enumObjectType.TypeLng)
                .KPRuser = CheckDBNull(dbReader("KPRuser"), enumObjectType.TypeStr)
                .KPRstatus = CheckDBNull(dbReader("KPRstatus"), enumObjectType.TypeStr)
                .KPRherkunft = CheckDBNull(dbReader("KPRherkunft"), enumObjectType.TypeStr)
                .KPRxml = CheckDBNull(dbReader("KPRxml"), enumObjectType.TypeStr)
                .KPRmailbody = CheckDBNull(dbReader("KPRmailbody"), enumObjectType.TypeStr)
                .KPRprojektnr = CheckDBNull(dbReader("KPRprojektnr"), enumObjectType.TypeLng)
                .KPReinheitennr = CheckDBNull(dbReader("KPReinheitennr"), enumObjectType.TypeStr)
                .KPRbereich = CheckDBNull(dbReader("KPRbereich"), enumObjectType.TypeStr)
                .KPRart = CheckDBNull(dbReader("KPRart"), enumObjectType.TypeStr)
                .KPRaeda = CheckDBNull(dbReader("KPRaeda"), enumObjectType.TypeDate)
                .KPRaeuser = CheckDBNull(dbReader("KPRaeuser"), enumObjectType.TypeStr)
                .KPRerda = CheckDBNull(dbReader("KPRerda"), enumObjectType.TypeDate)
                .KPReruser = CheckDBNull(dbReader("KPReruser"), enumObjectType.TypeStr)
            Else
                ' The With block keeps its original target, so clearing the variable only changes
                ' what is returned. Callers such as Update_KAMPR then receive Nothing.
                rKAMPR = Nothing
            End If
        End With
        ' The reader is closed on the normal path before returning, because gCnn is shared with
        ' all other commands of this class.
        dbReader.Close()

' The normal path falls through this label to Return, so the error block below runs only after a
' jump from On Error.
Exit_Read_KAMPR:

        Return rKAMPR

Err_Read_KAMPR:
        ' The reader is closed only if it was opened and is still open. After the message box the
        ' function ends without a Return, so the result is Nothing, the same as for a missing row.
        If dbReader IsNot Nothing AndAlso Not dbReader.IsClosed Then dbReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_KAMPR")

    End Function
    ''' <summary>
    ''' Replaces every double quote with a single quote in seven fields: KPRaeuser, KPReruser,
    ''' KPRmailtel, KPRname, KPRtext, KPRbemerkungen and KPRmailbody; for example, KPRtext 12" Rohr
    ''' becomes 12' Rohr. The other text fields pass through unchanged. It works on the passed
    ''' instance and returns that same reference.
    ''' </summary>
    Private Function Replace_Az(ByVal mKAMPR As KAMPR) As KAMPR


        Replace_Az = mKAMPR
        With Replace_Az
            .KPRaeuser = Replace(.KPRaeuser, """", "'")
            .KPReruser = Replace(.KPReruser, """", "'")
            .KPRmailtel = Replace(.KPRmailtel, """", "'")
            .KPRname = Replace(.KPRname, """", "'")
            .KPRtext = Replace(.KPRtext, """", "'")
            .KPRbemerkungen = Replace(.KPRbemerkungen, """", "'")
            .KPRmailbody = Replace(.KPRmailbody, """", "'")
        End With

    End Function

    'Merkt einen Textwert als Parameter vor und liefert den Platzhalter
    Private Shared Function TextParam(ByVal sqlParams As List(Of String), ByVal value As String) As String
        ' Nothing is queued as String.Empty, so a text property that was never set is stored as an
        ' empty string. For example, KPRtyp "A" followed by KPRmailtel Nothing gives the queue
        ' "A", "" and the SQL fragment ?, ?.
        sqlParams.Add(If(value, String.Empty))
        Return "?"
    End Function

    'Hängt die vorgemerkten Textwerte in ihrer Reihenfolge an das Command an
    Private Shared Sub AddTextParams(ByVal cmd As OleDbCommand, ByVal sqlParams As List(Of String))
        For Each value As String In sqlParams
            ' The name "?" has no meaning to OleDb, which binds strictly by position, so the only
            ' thing that matters is the order of this loop over sqlParams. Every value is passed
            ' as a String.
            cmd.Parameters.AddWithValue("?", value)
        Next
    End Sub

    'Eigenschaften
    '**************************************
    'KP-id
    '**************************************
    Public Property KPRkid() As Long
        Get
            Return mKPRkid
        End Get
        Set(ByVal Value As Long)
            mKPRkid = Value
        End Set
    End Property
    '**************************************
    'KP-id
    '**************************************
    Public Property KPRid() As Long
        Get
            Return mKPRid
        End Get
        Set(ByVal Value As Long)
            mKPRid = Value
        End Set
    End Property
    '**************************************
    'Datum
    '**************************************
    Public Property KPRdatum() As DateTime
        Get
            Return mKPRdatum
        End Get
        Set(ByVal Value As DateTime)
            mKPRdatum = Value
        End Set
    End Property
    '**************************************
    'Typ
    '**************************************
    Public Property KPRtyp() As String
        Get
            Return mKPRtyp
        End Get
        Set(ByVal Value As String)
            mKPRtyp = Value
        End Set
    End Property
    '**************************************
    'Mail oder telefon
    '**************************************
    Public Property KPRmailtel() As String
        Get
            Return mKPRmailtel
        End Get
        Set(ByVal Value As String)
            mKPRmailtel = Value
        End Set
    End Property
    '**************************************
    'Adressennummer
    '**************************************
    Public Property KPRadnr() As Long
        Get
            Return mKPRadnr
        End Get
        Set(ByVal Value As Long)
            mKPRadnr = Value
        End Set
    End Property
    '**************************************
    'Adressenname
    '**************************************
    Public Property KPRname() As String
        Get
            Return mKPRname
        End Get
        Set(ByVal Value As String)
            mKPRname = Value
        End Set
    End Property
    '**************************************
    'Text
    '**************************************
    Public Property KPRtext() As String
        Get
            Return mKPRtext
        End Get
        Set(ByVal Value As String)
            mKPRtext = Value
        End Set
    End Property
    '**************************************
    'Bmerkungen
    '**************************************
    Public Property KPRbemerkungen() As String
        Get
            Return mKPRbemerkungen
        End Get
        Set(ByVal Value As String)
            mKPRbemerkungen = Value
        End Set
    End Property
    '**************************************
    'Gf-Nummer
    '**************************************
    Public Property KPRgfnummer() As Long
        Get
            Return mKPRgfnummer
        End Get
        Set(ByVal Value As Long)
            mKPRgfnummer = Value
        End Set
    End Property
    '**************************************
    'User
    '**************************************
    Public Property KPRuser() As String
        Get
            Return mKPRuser
        End Get
        Set(ByVal Value As String)
            mKPRuser = Value
        End Set
    End Property
    '**************************************
    'Status
    '**************************************
    Public Property KPRstatus() As String
        Get
            ' Delete_KAMPR writes the text '2' here to mark a row as logically deleted; the update
            ' methods write this value through a text parameter.
            Return mKPRstatus
        End Get
        Set(ByVal Value As String)
            mKPRstatus = Value
        End Set
    End Property
    '**************************************
    'Herkuntf
    '**************************************
    Public Property KPRherkunft() As String
        Get
            Return mKPRherkunft
        End Get
        Set(ByVal Value As String)
            mKPRherkunft = Value
        End Set
    End Property
    '**************************************
    'Xml
    '**************************************
    Public Property KPRxml() As String
        Get
            Return mKPRxml
        End Get
        Set(ByVal Value As String)
            mKPRxml = Value
        End Set
    End Property
    '**************************************
    'Mailbody
    '**************************************
    Public Property KPRmailbody() As String
        Get
            Return mKPRmailbody
        End Get
        Set(ByVal Value As String)
            mKPRmailbody = Value
        End Set
    End Property
    '**************************************
    'Projektnummer
    '**************************************
    Public Property KPRprojektnr() As Long
        Get
            Return mKPRprojektnr
        End Get
        Set(ByVal Value As Long)
            mKPRprojektnr = Value
        End Set
    End Property
    '**************************************
    'Einheitennummer
    '**************************************
    Public Property KPReinheitennr() As String
        Get
            Return mKPReinheitennr
        End Get
        Set(ByVal Value As String)
            mKPReinheitennr = Value
        End Set
    End Property
    '**************************************
    'Bereich
    '**************************************
    Public Property KPRbereich() As String
        Get
            Return mKPRbereich
        End Get
        Set(ByVal Value As String)
            mKPRbereich = Value
        End Set
    End Property
    '**************************************
    'Art
    '**************************************
    Public Property KPRart() As String
        Get
            ' Only Insert_KAMPR writes this column and Read_KAMPR reads it; neither update method
            ' changes it.
            Return mKPRart
        End Get
        Set(ByVal Value As String)
            mKPRart = Value
        End Set
    End Property
    '**************************************
    'AEdatum
    '**************************************
    Public Property KPRaeda() As Date
        Get
            Return mKPRaeda
        End Get
        Set(ByVal Value As Date)
            mKPRaeda = Value
        End Set
    End Property
    '**************************************
    'AEuser
    '**************************************
    Public Property KPRaeuser() As String
        Get
            Return mKPRaeuser
        End Get
        Set(ByVal Value As String)
            mKPRaeuser = Value
        End Set
    End Property
    '**************************************
    'ERdatum
    '**************************************
    Public Property KPRerda() As Date
        Get
            Return mKPRerda
        End Get
        Set(ByVal Value As Date)
            mKPRerda = Value
        End Set
    End Property
    '**************************************
    'ERuser
    '**************************************
    Public Property KPReruser() As String
        Get
            Return mKPReruser
        End Get
        Set(ByVal Value As String)
            mKPReruser = Value
        End Set
    End Property

#Region "Joined Fields"
    ''' <summary>
    ''' None of the shown methods read or fill this property or _PJname; both keep whatever values
    ''' callers assign.
    ''' </summary>
    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property

    Public Property _PJname() As String
        Get
            Return m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property

#End Region
End Class
