' Maps one row of the KVERTRAG_SWK table to an object and reads, inserts, updates and deletes such
' rows through the shared OleDb connection gCnn. A row is found by KSKvertragsnr and KSKswnr.
' Read_KVERTRAG_SWK returns a filled object or Nothing. Update_KVERTRAG_SWK reads the stored row
' first, so that CheckAEDA can compare its KSKaeda with the caller's before anything is written.
' Text columns travel as positional OleDb parameters, while numbers, dates and the decimal amounts
' are concatenated into the SQL text with gAZ and StrFld. Each data method traps errors with On
' Error, shows a message box and returns False or Nothing instead of raising.
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Public Class KVERTRAG_SWK

    ' ****************************************************************************************
    '     Die neue Klasse zur Datenhaltung
    '
    Private mKSKvertragsnr As Long
    ''' <summary>
    ''' Together with mKSKvertragsnr this forms the key used by Read, both update methods and the
    ''' deletion of the KVERTRAG_SWP rows.
    ''' </summary>
    Private mKSKswnr As Long
    ''' <summary>
    ''' Only Delete_KVERTRAG_SWK also filters on the project number; Read and both update methods
    ''' match on contract and SW number alone.
    ''' </summary>
    Private mKSKprojektnr As Long
    Private mKSKeinheitennr As String
    ''' <summary>
    ''' The four amounts are stored exactly as set; nothing in this class derives KSKmwst or
    ''' KSKbrutto from KSKnetto and KSKmwstproz.
    ''' </summary>
    Private mKSKnetto As Decimal
    Private mKSKmwstproz As Decimal
    Private mKSKmwst As Decimal
    Private mKSKbrutto As Decimal
    Private mKSKdatum As Date
    Private mKSKbeschreibung As String
    ''' <summary>
    ''' Handed to Geschäftsfall_löschen on delete, and rewritten by Update_KVERTRAG_SWK_GF together
    ''' with KSKgfnrpos and KSKstoreid.
    ''' </summary>
    Private mKSKgfnummer As Long
    Private mKSKgfnrpos As Long
    Private mKSKstoreid As Long
    ''' <summary>
    ''' The database column is set to Now() by every insert and full update, never from this field;
    ''' the field only carries the value that Update compares.
    ''' </summary>
    Private mKSKaeda As Date
    Private mKSKaeuser As String
    Private mKSKerda As Date
    Private mKSKeruser As String
    Private mKSKkzth As String

    ' ****************************************************************************************
    '     Löschen
    '
    Public Function Delete_KVERTRAG_SWK(mKVERTRAG_SWK As KVERTRAG_SWK) As Boolean
        Dim qry As String
        Dim cmd As OleDb.OleDbCommand

        On Error GoTo Err_Delete
        Call Geschäftsfall_löschen(mKVERTRAG_SWK.KSKgfnummer, 0)

        Call Delete_ALL("KVERTRAG_SWP", "KSPvertragsnr = " & mKVERTRAG_SWK.KSKvertragsnr & " AND KSPswnr = " & mKVERTRAG_SWK.KSKswnr)

        ' For KSKvertragsnr 1234, KSKprojektnr 7 and KSKswnr 2 the statement ends in "WHERE
        ' KSKvertragsnr = 1234 AND KSKprojektnr = 7 AND KSKswnr = 2".
        qry = "DELETE FROM KVERTRAG_SWK WHERE KSKvertragsnr = " & mKVERTRAG_SWK.KSKvertragsnr & " AND KSKprojektnr = " & mKVERTRAG_SWK.KSKprojektnr & " AND KSKswnr = " & mKVERTRAG_SWK.KSKswnr

        cmd = New OleDb.OleDbCommand(qry, gCnn)
        If Not OleCommand(cmd, "KVERTRAG_SWK") Then
            Return False
        Else
            Return True
        End If

' Reached only through On Error, because both branches above return first.
Err_Delete:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Delete_KVERTRAG_SWK")

        Return False
    End Function

    ' ****************************************************************************************
    '     Update
    '
    Public Function Update_KVERTRAG_SWK(mKVERTRAG_SWK As KVERTRAG_SWK) As Boolean
        Dim qry As String
        Dim leseKVERTRAG_SWK As KVERTRAG_SWK
        Dim cmd As OleDb.OleDbCommand

        leseKVERTRAG_SWK = New KVERTRAG_SWK

        On Error GoTo Err_Update
        leseKVERTRAG_SWK = leseKVERTRAG_SWK.Read_KVERTRAG_SWK(mKVERTRAG_SWK.KSKvertragsnr, mKVERTRAG_SWK.KSKswnr)
        ' CheckAEDA receives the stored change time and the one the caller's object carries; a
        ' False result stops the method before any SQL runs.
        If Not CheckAEDA(leseKVERTRAG_SWK.mKSKaeda, mKVERTRAG_SWK.KSKaeda) Then
            Return False
        End If

        ' The key columns are set to the same values they are matched on, so they stay unchanged,
        ' while KSKprojektnr can change. KSKaeda is stamped with Now(), but KSKerda is written
        ' back from the object, so an object not filled by Read puts whatever it holds into the
        ' stored creation date.
        qry = "UPDATE KVERTRAG_SWK set " &
                    "KSKvertragsnr = " & gAZ & mKVERTRAG_SWK.KSKvertragsnr & gAZ & ", " &
                    "KSKswnr = " & gAZ & mKVERTRAG_SWK.KSKswnr & gAZ & ", " &
                    "KSKprojektnr = " & gAZ & mKVERTRAG_SWK.KSKprojektnr & gAZ & ", " &
                    "KSKeinheitennr = ?, " &
                    "KSKnetto = " & gAZ & StrFld(mKVERTRAG_SWK.KSKnetto) & gAZ & ", " &
                    "KSKmwstproz = " & gAZ & StrFld(mKVERTRAG_SWK.KSKmwstproz) & gAZ & ", " &
                    "KSKmwst = " & gAZ & StrFld(mKVERTRAG_SWK.KSKmwst) & gAZ & ", " &
                    "KSKbrutto = " & gAZ & StrFld(mKVERTRAG_SWK.KSKbrutto) & gAZ & ", " &
                    "KSKdatum = " & gAZ & mKVERTRAG_SWK.KSKdatum & gAZ & ", " &
                    "KSKbeschreibung = ?, " &
                    "KSKgfnummer = " & gAZ & mKVERTRAG_SWK.KSKgfnummer & gAZ & ", " &
                    "KSKgfnrpos = " & gAZ & mKVERTRAG_SWK.KSKgfnrpos & gAZ & ", " &
                    "KSKstoreid = " & gAZ & mKVERTRAG_SWK.KSKstoreid & gAZ & ", " &
                    "KSKkzth = ?, " &
                     "KSKaeda = " & gAZ & Now() & gAZ & ", " &
                     "KSKaeuser = ?, " &
                     "KSKerda = " & gAZ & mKVERTRAG_SWK.KSKerda & gAZ & ", " &
                     "KSKeruser = ?  " &
                     "WHERE KSKvertragsnr = " & mKVERTRAG_SWK.KSKvertragsnr & " AND KSKswnr = " & mKVERTRAG_SWK.KSKswnr

        ' OleDb binds parameters by position, not by name, so these five calls must stay in the
        ' order of the ? marks: einheitennr, beschreibung, kzth, aeuser, eruser. If(x, "") turns
        ' Nothing into an empty string.
        cmd = New OleDb.OleDbCommand(qry, gCnn)
        cmd.Parameters.AddWithValue("?", If(mKVERTRAG_SWK.KSKeinheitennr, ""))
        cmd.Parameters.AddWithValue("?", If(mKVERTRAG_SWK.KSKbeschreibung, ""))
        cmd.Parameters.AddWithValue("?", If(mKVERTRAG_SWK.KSKkzth, ""))
        ' The change user is always the current gWinUser, not the object's KSKaeuser.
        cmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        cmd.Parameters.AddWithValue("?", If(mKVERTRAG_SWK.KSKeruser, ""))
        If Not OleCommand(cmd, "KVERTRAG_SWK") Then
            Return False
        Else
            Return True
        End If

Err_Update:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update KVERTRAG_SWK")

        Return False
    End Function

    ''' <summary>
    ''' Rewrites only KSKgfnummer, KSKgfnrpos and KSKstoreid for the row keyed by KSKvertragsnr and
    ''' KSKswnr. Unlike Update_KVERTRAG_SWK it neither calls CheckAEDA nor touches KSKaeda or
    ''' KSKaeuser, so the stored change time stays as it was.
    ''' </summary>
    Public Function Update_KVERTRAG_SWK_GF(mKVERTRAG_SWK As KVERTRAG_SWK) As Boolean
        Dim qry As String
        Dim leseKVERTRAG_SWK As KVERTRAG_SWK
        Dim cmd As OleDb.OleDbCommand

        leseKVERTRAG_SWK = New KVERTRAG_SWK

        On Error GoTo Err_Update

        qry = "UPDATE KVERTRAG_SWK set " &
                    "KSKgfnummer = " & gAZ & mKVERTRAG_SWK.KSKgfnummer & gAZ & ", " &
                    "KSKgfnrpos = " & gAZ & mKVERTRAG_SWK.KSKgfnrpos & gAZ & ", " &
                    "KSKstoreid = " & gAZ & mKVERTRAG_SWK.KSKstoreid & gAZ & "  " &
                    "WHERE KSKvertragsnr = " & mKVERTRAG_SWK.KSKvertragsnr & " AND KSKswnr = " & mKVERTRAG_SWK.KSKswnr

        cmd = New OleDb.OleDbCommand(qry, gCnn)
        If Not OleCommand(cmd, "KVERTRAG_SWK") Then
            Return False
        Else
            Return True
        End If

Err_Update:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update KVERTRAG_SWK_GF")

        Return False
    End Function

    ' ****************************************************************************************
    '     Insert
    '
    Public Function Insert_KVERTRAG_SWK(nKVERTRAG_SWK) As Boolean
        Dim qry As String
        Dim cmd As OleDb.OleDbCommand

        On Error GoTo Err_Insert

        ' Both date columns receive Now() and both user columns receive gWinUser, so any values
        ' the object holds in KSKaeda, KSKerda, KSKaeuser and KSKeruser are not used.
        qry = "INSERT INTO KVERTRAG_SWK (" &
                "KSKvertragsnr, " &
                "KSKswnr, " &
                "KSKprojektnr, " &
                "KSKeinheitennr, " &
                "KSKnetto, " &
                "KSKmwstproz, " &
                "KSKmwst, " &
                "KSKbrutto, " &
                "KSKdatum, " &
                "KSKbeschreibung, " &
                "KSKgfnummer, " &
                "KSKgfnrpos, " &
                "KSKstoreid, " &
                "KSKkzth, " &
                "KSKaeda, " &
                "KSKaeuser, " &
                "KSKerda, " &
                "KSKeruser) VALUES (" &
                gAZ & nKVERTRAG_SWK.KSKvertragsnr & gAZ & ", " &
                gAZ & nKVERTRAG_SWK.KSKswnr & gAZ & ", " &
                gAZ & nKVERTRAG_SWK.KSKprojektnr & gAZ & ", " &
                "?, " &
                gAZ & StrFld(nKVERTRAG_SWK.KSKnetto) & gAZ & ", " &
                gAZ & StrFld(nKVERTRAG_SWK.KSKmwstproz) & gAZ & ", " &
                gAZ & StrFld(nKVERTRAG_SWK.KSKmwst) & gAZ & ", " &
                gAZ & StrFld(nKVERTRAG_SWK.KSKbrutto) & gAZ & ", " &
                gAZ & nKVERTRAG_SWK.KSKdatum & gAZ & ", " &
                "?, " &
                gAZ & nKVERTRAG_SWK.KSKgfnummer & gAZ & ", " &
                gAZ & nKVERTRAG_SWK.KSKgfnrpos & gAZ & ", " &
                gAZ & nKVERTRAG_SWK.KSKstoreid & gAZ & ", " &
                "?, " &
                gAZ & Now() & gAZ & ", " &
                "?, " &
                gAZ & Now() & gAZ & ", " &
                "?)"

        ' The parameter order must match the five ? marks: einheitennr, beschreibung, kzth, then
        ' gWinUser for aeuser and again for eruser.
        cmd = New OleDb.OleDbCommand(qry, gCnn)
        cmd.Parameters.AddWithValue("?", If(CStr(nKVERTRAG_SWK.KSKeinheitennr), ""))
        cmd.Parameters.AddWithValue("?", If(CStr(nKVERTRAG_SWK.KSKbeschreibung), ""))
        cmd.Parameters.AddWithValue("?", If(CStr(nKVERTRAG_SWK.KSKkzth), ""))
        cmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        cmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        If Not OleCommand(cmd, "KVERTRAG_SWK") Then
            Return False
        Else
            Return True
        End If

Err_Insert:
        ' DupKeyError is given only the error text. A match produces the duplicate-key message and
        ' any other error shows number and description; both paths return False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, "Fehler in Insert KVERTRAG_SWK")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, vbCritical, "Fehler in Insert KVERTRAG_SWK")
            Return False
        End If

    End Function

    ' ****************************************************************************************
    '     Lesen
    '
    Public Function Read_KVERTRAG_SWK(nKSKvertragsnr As Long, nKSKswnr As Long) As KVERTRAG_SWK
        Dim qry As String
        Dim cmd As OleDb.OleDbCommand
        Dim leseKVERTRAG_SWK As KVERTRAG_SWK
        Dim dbread As OleDb.OleDbDataReader

        leseKVERTRAG_SWK = New KVERTRAG_SWK

        On Error GoTo Err_Read_KVERTRAG_SWK
        qry = "SELECT * FROM KVERTRAG_SWK WHERE KSKvertragsnr = " & nKSKvertragsnr & " AND KSKswnr = " & nKSKswnr
        cmd = New OleDb.OleDbCommand(qry, gCnn)

        dbread = cmd.ExecuteReader
        ' Read moves to the first row, and HasRows then decides between filling the object and
        ' returning Nothing; if several rows matched, only the first would be used.
        Call dbread.Read()
        If dbread.HasRows Then
            ' Each column passes through CheckDBNull with the type that the matching property
            ' expects: Long, String, Currency for the Decimal amounts, or Date.
            leseKVERTRAG_SWK.KSKvertragsnr = CheckDBNull(dbread.Item("KSKvertragsnr"), enumObjectType.TypeLong)
            leseKVERTRAG_SWK.KSKswnr = CheckDBNull(dbread.Item("KSKswnr"), enumObjectType.TypeLong)
            leseKVERTRAG_SWK.KSKprojektnr = CheckDBNull(dbread.Item("KSKprojektnr"), enumObjectType.TypeLong)
            leseKVERTRAG_SWK.KSKeinheitennr = CheckDBNull(dbread.Item("KSKeinheitennr"), enumObjectType.TypeString)
            leseKVERTRAG_SWK.KSKnetto = CheckDBNull(dbread.Item("KSKnetto"), enumObjectType.TypeCurrency)
            leseKVERTRAG_SWK.KSKmwstproz = CheckDBNull(dbread.Item("KSKmwstproz"), enumObjectType.TypeCurrency)
            leseKVERTRAG_SWK.KSKmwst = CheckDBNull(dbread.Item("KSKmwst"), enumObjectType.TypeCurrency)
            leseKVERTRAG_SWK.KSKbrutto = CheckDBNull(dbread.Item("KSKbrutto"), enumObjectType.TypeCurrency)
            leseKVERTRAG_SWK.KSKdatum = CheckDBNull(dbread.Item("KSKdatum"), enumObjectType.TypeDate)
            leseKVERTRAG_SWK.KSKbeschreibung = CheckDBNull(dbread.Item("KSKbeschreibung"), enumObjectType.TypeString)
            leseKVERTRAG_SWK.KSKstoreid = CheckDBNull(dbread.Item("KSKstoreid"), enumObjectType.TypeLong)
            leseKVERTRAG_SWK.KSKgfnummer = CheckDBNull(dbread.Item("KSKgfnummer"), enumObjectType.TypeLong)
            leseKVERTRAG_SWK.KSKgfnrpos = CheckDBNull(dbread.Item("KSKgfnrpos"), enumObjectType.TypeLong)
            leseKVERTRAG_SWK.KSKkzth = CheckDBNull(dbread.Item("KSKkzth"), enumObjectType.TypeString)
            leseKVERTRAG_SWK.KSKaeda = CheckDBNull(dbread.Item("KSKaeda"), enumObjectType.TypeDate)
            leseKVERTRAG_SWK.KSKaeuser = CheckDBNull(dbread.Item("KSKaeuser"), enumObjectType.TypeString)
            leseKVERTRAG_SWK.KSKerda = CheckDBNull(dbread.Item("KSKerda"), enumObjectType.TypeDate)
            leseKVERTRAG_SWK.KSKeruser = CheckDBNull(dbread.Item("KSKeruser"), enumObjectType.TypeString)
        Else
            leseKVERTRAG_SWK = Nothing
        End If
        ' The reader is closed here on the normal path, and in the error handler below on the
        ' failing path.
        dbread.Close()

        Return leseKVERTRAG_SWK

Err_Read_KVERTRAG_SWK:
        ' dbread can still be Nothing if the error came before ExecuteReader returned, hence the
        ' check before closing.
        If dbread IsNot Nothing AndAlso Not dbread.IsClosed Then dbread.Close()
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Read_KVERTRAG_SWK")
        Return Nothing

    End Function

    ' ****************************************************************************************
    '     Properties
    '
    Property KSKvertragsnr() As Long
        Set(ByVal value As Long)
            Me.mKSKvertragsnr = value
        End Set
        Get
            Return Me.mKSKvertragsnr
        End Get
    End Property

    Property KSKswnr() As Long
        Set(ByVal value As Long)
            Me.mKSKswnr = value
        End Set
        Get
            Return Me.mKSKswnr
        End Get
    End Property

    Property KSKprojektnr() As Long
        Set(ByVal value As Long)
            Me.mKSKprojektnr = value
        End Set
        Get
            Return Me.mKSKprojektnr
        End Get
    End Property

    Property KSKeinheitennr() As String
        Set(ByVal value As String)
            Me.mKSKeinheitennr = value
        End Set
        Get
            Return Me.mKSKeinheitennr
        End Get
    End Property

    Property KSKmwstproz() As Decimal
        Set(ByVal value As Decimal)
            Me.mKSKmwstproz = value
        End Set
        Get
            Return Me.mKSKmwstproz
        End Get
    End Property

    Property KSKnetto() As Decimal
        Set(ByVal value As Decimal)
            Me.mKSKnetto = value
        End Set
        Get
            Return Me.mKSKnetto
        End Get
    End Property

    Property KSKmwst() As Decimal
        Set(ByVal value As Decimal)
            Me.mKSKmwst = value
        End Set
        Get
            Return Me.mKSKmwst
        End Get
    End Property

    Property KSKbrutto() As Decimal
        Set(ByVal value As Decimal)
            Me.mKSKbrutto = value
        End Set
        Get
            Return Me.mKSKbrutto
        End Get
    End Property

    Property KSKdatum() As Date
        Set(ByVal value As Date)
            Me.mKSKdatum = value
        End Set
        Get
            Return Me.mKSKdatum
        End Get
    End Property

    Property KSKbeschreibung() As String
        Set(ByVal value As String)
            Me.mKSKbeschreibung = value
        End Set
        Get
            Return Me.mKSKbeschreibung
        End Get
    End Property

    Property KSKgfnummer() As Long
        Set(ByVal value As Long)
            Me.mKSKgfnummer = value
        End Set
        Get
            Return Me.mKSKgfnummer
        End Get
    End Property

    Property KSKgfnrpos() As Long
        Set(ByVal value As Long)
            Me.mKSKgfnrpos = value
        End Set
        Get
            Return Me.mKSKgfnrpos
        End Get
    End Property

    Property KSKstoreid() As Long
        Set(ByVal value As Long)
            Me.mKSKstoreid = value
        End Set
        Get
            Return Me.mKSKstoreid
        End Get
    End Property


    ''' <summary>
    ''' Update passes this value to CheckAEDA as the caller's change time, while the column itself
    ''' is always set to Now() instead.
    ''' </summary>
    Property KSKaeda() As Date
        Set(ByVal value As Date)
            Me.mKSKaeda = value
        End Set
        Get
            Return Me.mKSKaeda
        End Get
    End Property

    Property KSKaeuser() As String
        Set(ByVal value As String)
            Me.mKSKaeuser = value
        End Set
        Get
            Return Me.mKSKaeuser
        End Get
    End Property

    ''' <summary>
    ''' Update_KVERTRAG_SWK writes this value back into KSKerda, while Insert ignores it and uses
    ''' Now().
    ''' </summary>
    Property KSKerda() As Date
        Set(ByVal value As Date)
            Me.mKSKerda = value
        End Set
        Get
            Return Me.mKSKerda
        End Get
    End Property

    ''' <summary>
    ''' Written back by Update_KVERTRAG_SWK; Insert ignores it and stores gWinUser instead.
    ''' </summary>
    Property KSKeruser() As String
        Set(ByVal value As String)
            Me.mKSKeruser = value
        End Set
        Get
            Return Me.mKSKeruser
        End Get
    End Property

    Property KSKkzth() As String
        Set(ByVal value As String)
            Me.mKSKkzth = value
        End Set
        Get
            Return Me.mKSKkzth
        End Get
    End Property

End Class
