' Maps one row of the AR_POS table, keyed by ARParechnungsnr and ARParechnungspos, to an object
' and reads, inserts, updates and deletes that row over the shared OleDb connection gCnn. Update
' first re-reads the stored row with Read_AR_POS and hands its ARPaeda to CheckAEDA together with
' the caller's, so the object being saved must carry the change timestamp from an earlier read.
' Insert and Update both normalise ARPloek and run Replace_Az before building SQL. That SQL
' inlines numbers and dates wrapped in gAZ and passes the text columns as positional ? parameters,
' which AddTextParameter appends in matching order. Each of the four database methods reports
' failures in a message box and returns False or Nothing instead of throwing.
Imports GCON

Public Class AR_POS
    ''' <summary>
    ''' This field and mARParechnungspos together form the key that the WHERE clauses of
    ''' Read_AR_POS, Update_AR_POS and Delete_AR_POS filter on.
    ''' </summary>
    Dim mARParechnungsnr As Long
    Dim mARParechnungspos As Long
    Dim mARPpositionsart As String
    Dim mARPtext As String
    ''' <summary>
    ''' Stored as Boolean but exposed through an Integer property, so a value set through ARPmwstkz
    ''' reads back as -1 or 0 (see ARPmwstkz).
    ''' </summary>
    Dim mARPmwstkz As Boolean
    Dim mARPnetto As Decimal
    Dim mARPmwst As Decimal
    Dim mARPbrutto As Decimal
    Dim mARPanteilproz As Decimal
    Dim mARPzahlbetrag As Decimal
    Dim mARPzahldatum As Date
    Dim mARPzinstage As Long
    Dim mARPanzahl As Decimal
    Dim mARPmeh As String
    Dim mARPpreis As Decimal
    ''' <summary>
    ''' After Insert_AR_POS or Update_AR_POS this holds either "*" or a single space, because both
    ''' methods turn any other value into " ".
    ''' </summary>
    Dim mARPloek As String
    ''' <summary>
    ''' Compared by CheckAEDA against the stored row's value in Update_AR_POS; Insert and Update
    ''' then write Now to the column, not this field.
    ''' </summary>
    Dim mARPaeda As Date
    Dim mARPaeuser As String
    Dim mARPerda As Date
    Dim mARPeruser As String
    Dim mARPnettoEM As Decimal
    Dim mARPmwstEM As Decimal
    Dim mARPbruttoEM As Decimal
    Dim mARPkzEM As String
    Dim mARPkzth As String
    ''' <summary>
    ''' Deletes exactly the row matching both key values of the given object; the parameter is
    ''' untyped, so its members are resolved late at run time.
    ''' </summary>
    Public Function Delete_AR_POS(ByVal mAR_POS) As Boolean
        On Error GoTo L0
        Dim sql As String
        ' Both key values are Long and are concatenated without gAZ, e.g. key 4711/2 gives "WHERE
        ' ARParechnungsnr = 4711 AND ARParechnungspos = 2".
        sql = "DELETE FROM AR_POS WHERE ARParechnungsnr = " & _
        mAR_POS.ARParechnungsnr & _
        " AND ARParechnungspos = " & _
        mAR_POS.ARParechnungspos
        Dim oc As New OleDb.OleDbCommand(sql, gCnn)
        ' OleCommand runs the statement and reports its own failure, so a False here is passed on
        ' without a second message.
        If Not OleCommand(oc, "AR_POS") Then Return False
        Return True
' Any run-time error above lands here, shows its number and text, and the method returns False.
L0:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Delete_AR_POS")
        Return False
    End Function
    ''' <summary>
    ''' Saves every column of the given object over the row with the same key, but only after the
    ''' stored row passes the CheckAEDA test on ARPaeda; returns True when OleCommand succeeds.
    ''' </summary>
    Public Function Update_AR_POS(ByVal mAR_POS As AR_POS) As Boolean
        Dim RT As Boolean
        Dim sql As String
        Dim oc As New OleDb.OleDbCommand
        Dim mAR_POS_ALT As New AR_POS
        On Error GoTo L0
        'Satz ohne Locking einlesen
        mAR_POS_ALT = mAR_POS_ALT.Read_AR_POS(mAR_POS.ARParechnungsnr, mAR_POS.ARParechnungspos)
        ' Konsistenz der aktualisierten Daten prüfen
        ' DB-Spalte aus Eingabemaske: ARParechnungsnr
        ' DB-Spalte aus Eingabemaske: ARParechnungspos
        ' DB-Spalte aus Eingabemaske: ARPpositionsart
        ' DB-Spalte aus Eingabemaske: ARPtext
        ' DB-Spalte aus Eingabemaske: ARPmwstkz
        ' DB-Spalte aus Eingabemaske: ARPnetto
        ' DB-Spalte aus Eingabemaske: ARPmwst
        ' DB-Spalte aus Eingabemaske: ARPbrutto
        ' DB-Spalte aus Eingabemaske: ARPanteilproz
        ' DB-Spalte aus Eingabemaske: ARPzahlbetrag
        ' DB-Spalte aus Eingabemaske: ARPzahldatum
        ' DB-Spalte aus Eingabemaske: ARPzinstage
        ' DB-Spalte aus Eingabemaske: ARPanzahl
        ' DB-Spalte aus Eingabemaske: ARPmeh
        ' DB-Spalte aus Eingabemaske: ARPpreis
        ' DB-Spalte aus Eingabemaske: ARPloek
        ' DB-Spalte aus Eingabemaske: ARPaeda
        ' DB-Spalte aus Eingabemaske: ARPaeuser
        ' DB-Spalte aus Eingabemaske: ARPerda
        ' DB-Spalte aus Eingabemaske: ARPeruser
        ' DB-Spalte aus Eingabemaske: ARPnettoEM
        ' DB-Spalte aus Eingabemaske: ARPmwstEM
        ' DB-Spalte aus Eingabemaske: ARPbruttoEM
        ' DB-Spalte aus Eingabemaske: ARPkzEM
        ' DB-Spalte aus Eingabemaske: ARPkzth
        ' Feld 'geloescht' wird vor Delete belegt
        If mAR_POS.ARPloek <> "*" Then mAR_POS.ARPloek = " "
        ' DB-Field: Update_Function
        If RT = False Then
        ' If Read_AR_POS found no row, mAR_POS_ALT is Nothing, reading its ARPaeda raises an error
        ' and control goes to L0, so updating a missing row ends in a message box and False. A
        ' False from CheckAEDA stops the method before any SQL is built.
        If Not CheckAEDA(mAR_POS_ALT.ARPaeda, mAR_POS.ARPaeda) Then Return False
        End If
        'replace Quotes (") by apostroph (')
        Replace_Az(mAR_POS)
        ' The key columns are rewritten with their own values, ARPaeda becomes the current time
        ' and ARPmwstkz is inlined as the number the Integer property yields, e.g. -1 for True and
        ' 0 for False.
        sql = "UPDATE AR_POS set " & _
        "ARParechnungsnr = " & gAZ & mAR_POS.ARParechnungsnr & gAZ & _
        ", ARParechnungspos = " & gAZ & mAR_POS.ARParechnungspos & gAZ & _
        ", ARPpositionsart = ?" & _
        ", ARPtext = ?" & _
        ", ARPmwstkz = " & mAR_POS.ARPmwstkz & _
        ", ARPnetto = " & gAZ & StrFld(mAR_POS.ARPnetto) & gAZ & _
        ", ARPmwst = " & gAZ & StrFld(mAR_POS.ARPmwst) & gAZ & _
        ", ARPbrutto = " & gAZ & StrFld(mAR_POS.ARPbrutto) & gAZ & _
        ", ARPnettoEM = " & gAZ & StrFld(mAR_POS.ARPnettoEM) & gAZ & _
        ", ARPmwstEM = " & gAZ & StrFld(mAR_POS.ARPmwstEM) & gAZ & _
        ", ARPbruttoEM = " & gAZ & StrFld(mAR_POS.ARPbruttoEM) & gAZ & _
        ", ARPanteilproz = " & gAZ & StrFld(mAR_POS.ARPanteilproz) & gAZ & _
        ", ARPzahlbetrag = " & gAZ & StrFld(mAR_POS.ARPzahlbetrag) & gAZ & _
        ", ARPzahldatum = " & gAZ & mAR_POS.ARPzahldatum & gAZ & _
        ", ARPzinstage = " & gAZ & mAR_POS.ARPzinstage & gAZ & _
        ", ARPanzahl = " & gAZ & StrFld(mAR_POS.ARPanzahl) & gAZ & _
        ", ARPmeh = ?" & _
        ", ARPpreis = " & gAZ & StrFld(mAR_POS.ARPpreis) & gAZ & _
        ", ARPkzEM = ?" & _
        ", ARPkzth = ?" & _
        ", ARPloek = ?" & _
        ", ARPaeda = " & gAZ & Now & gAZ & _
        ", ARPaeuser = ?" & _
        ", ARPerda = " & gAZ & mAR_POS.ARPerda & gAZ & _
        ", ARPeruser = ?" & _
        "  WHERE ARParechnungsnr = " & mAR_POS.ARParechnungsnr & _
        " AND ARParechnungspos = " & mAR_POS.ARParechnungspos
        ' The command is filled in step by step rather than through the constructor, because it
        ' was created before the SQL text existed.
        oc.CommandText = sql
        oc.Connection = gCnn
        ' OleDb binds ? markers by position, not by name, so these eight calls must follow the
        ' order of the ? markers in the SET list: positionsart, text, meh, kzEM, kzth, loek,
        ' aeuser, eruser.
        AddTextParameter(oc, mAR_POS.ARPpositionsart)
        AddTextParameter(oc, mAR_POS.ARPtext)
        AddTextParameter(oc, mAR_POS.ARPmeh)
        AddTextParameter(oc, mAR_POS.ARPkzEM)
        AddTextParameter(oc, mAR_POS.ARPkzth)
        AddTextParameter(oc, mAR_POS.ARPloek)
        ' ARPaeuser always receives the current Windows user from gWinUser; whatever the object
        ' held in ARPaeuser is not written.
        AddTextParameter(oc, gWinUser)
        AddTextParameter(oc, mAR_POS.ARPeruser)
        If Not OleCommand(oc, "AR_POS") Then Return False
        Return True
' Same reporting as in Delete_AR_POS: message box with error number and text, then False.
L0:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update AR_POS")
        Return False
    End Function
    ''' <summary>
    ''' Adds a new row built from the object; the creation and change timestamps and both user
    ''' columns are set here and not taken from the object.
    ''' </summary>
    Public Function Insert_AR_POS(ByVal mAR_POS As AR_POS) As Boolean
        Dim sql As String
        On Error GoTo L0
        ' DB-Spalte aus Eingabemaske: ARParechnungsnr
        ' DB-Spalte aus Eingabemaske: ARParechnungspos
        ' DB-Spalte aus Eingabemaske: ARPpositionsart
        ' DB-Spalte aus Eingabemaske: ARPtext
        ' DB-Spalte aus Eingabemaske: ARPmwstkz
        ' DB-Spalte aus Eingabemaske: ARPnetto
        ' DB-Spalte aus Eingabemaske: ARPmwst
        ' DB-Spalte aus Eingabemaske: ARPbrutto
        ' DB-Spalte aus Eingabemaske: ARPanteilproz
        ' DB-Spalte aus Eingabemaske: ARPzahlbetrag
        ' DB-Spalte aus Eingabemaske: ARPzahldatum
        ' DB-Spalte aus Eingabemaske: ARPzinstage
        ' DB-Spalte aus Eingabemaske: ARPanzahl
        ' DB-Spalte aus Eingabemaske: ARPmeh
        ' DB-Spalte aus Eingabemaske: ARPpreis
        ' DB-Spalte aus Eingabemaske: ARPloek
        ' DB-Spalte aus Eingabemaske: ARPaeda
        ' DB-Spalte aus Eingabemaske: ARPaeuser
        ' DB-Spalte aus Eingabemaske: ARPerda
        ' DB-Spalte aus Eingabemaske: ARPeruser
        ' DB-Spalte aus Eingabemaske: ARPnettoEM
        ' DB-Spalte aus Eingabemaske: ARPmwstEM
        ' DB-Spalte aus Eingabemaske: ARPbruttoEM
        ' DB-Spalte aus Eingabemaske: ARPkzEM
        ' DB-Spalte aus Eingabemaske: ARPkzth
        If mAR_POS.ARPloek <> "*" Then mAR_POS.ARPloek = " "
        'replace double Quotes (") by apostroph (')
        Replace_Az(mAR_POS)
        ' The VALUES list follows the column list one to one, so adding or moving a column means
        ' changing both lists and the AddTextParameter calls below. ARPaeda and ARPerda both
        ' receive Now.
        sql = "INSERT INTO AR_POS (" & _
        "ARParechnungsnr, ARParechnungspos, ARPpositionsart, ARPtext, ARPmwstkz, ARPnetto, ARPmwst, ARPbrutto, ARPkzEM, ARPnettoEM, ARPmwstEM, ARPbruttoEM, ARPanteilproz, ARPzahlbetrag, ARPzahldatum, ARPzinstage, ARPanzahl, ARPmeh, ARPpreis, ARPkzth, ARPloek, ARPaeda, ARPaeuser, ARPerda, ARPeruser) " & _
        "VALUES (" & _
        gAZ & mAR_POS.ARParechnungsnr & gAZ & ", " & _
        gAZ & mAR_POS.ARParechnungspos & gAZ & ", " & _
        "?, " & _
        "?, " & _
        mAR_POS.ARPmwstkz & ", " & _
        gAZ & StrFld(mAR_POS.ARPnetto) & gAZ & ", " & _
        gAZ & StrFld(mAR_POS.ARPmwst) & gAZ & ", " & _
        gAZ & StrFld(mAR_POS.ARPbrutto) & gAZ & ", " & _
        "?, " & _
        gAZ & StrFld(mAR_POS.ARPnettoEM) & gAZ & ", " & _
        gAZ & StrFld(mAR_POS.ARPmwstEM) & gAZ & ", " & _
        gAZ & StrFld(mAR_POS.ARPbruttoEM) & gAZ & ", " & _
        gAZ & StrFld(mAR_POS.ARPanteilproz) & gAZ & ", " & _
        gAZ & StrFld(mAR_POS.ARPzahlbetrag) & gAZ & ", " & _
        gAZ & mAR_POS.ARPzahldatum & gAZ & ", " & _
        gAZ & mAR_POS.ARPzinstage & gAZ & ", " & _
        gAZ & StrFld(mAR_POS.ARPanzahl) & gAZ & ", " & _
        "?, " & _
        gAZ & StrFld(mAR_POS.ARPpreis) & gAZ & ", " & _
        "?, " & _
        "?, " & _
        gAZ & Now & gAZ & ", " & _
        "?, " & _
        gAZ & Now & gAZ & ", " & _
        "?)"
        Dim oc As New OleDb.OleDbCommand(sql, gCnn)
        ' This order differs from Update_AR_POS because ARPkzEM comes before ARPmeh in the INSERT
        ' column list; the markers are positionsart, text, kzEM, meh, kzth, loek, aeuser, eruser.
        AddTextParameter(oc, mAR_POS.ARPpositionsart)
        AddTextParameter(oc, mAR_POS.ARPtext)
        AddTextParameter(oc, mAR_POS.ARPkzEM)
        AddTextParameter(oc, mAR_POS.ARPmeh)
        AddTextParameter(oc, mAR_POS.ARPkzth)
        AddTextParameter(oc, mAR_POS.ARPloek)
        ' Both ARPaeuser and ARPeruser are bound to gWinUser, so a new row always records the
        ' current Windows user as creator and last editor.
        AddTextParameter(oc, gWinUser)
        AddTextParameter(oc, gWinUser)
        If Not OleCommand(oc, "AR_POS") Then Return False
        Return True
L0:
        ' DupKeyError inspects the error text; a duplicate of the two-column key gets its own
        ' message instead of the generic one.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, _
                   "Fehler in Insert AR_POS")
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, _
        vbCritical, "Fehler in Insert AR_POS")
        Return False
    End Function
    ''' <summary>
    ''' Returns a new, filled AR_POS for the given key, or Nothing when no row matches or an error
    ''' occurs, so callers cannot tell those two cases apart by the result alone. The instance it is
    ''' called on is not changed.
    ''' </summary>
    Public Function Read_AR_POS(ByVal nARParechnungsnr As Long, _
                                ByVal nARParechnungspos As Long) As AR_POS
        On Error GoTo L0
        Dim mAR_POS As New AR_POS
        Dim dr As OleDb.OleDbDataReader
        Dim sql As String
        sql = "SELECT * FROM AR_POS WHERE " & _
        "ARParechnungsnr = " & nARParechnungsnr & " AND " & _
        "ARParechnungspos = " & nARParechnungspos
        Dim oc As New OleDb.OleDbCommand(sql, gCnn)
        dr = oc.ExecuteReader
        ' HasRows is tested after the first Read; with an empty result the object is discarded and
        ' Nothing is returned.
        dr.Read()
        If dr.HasRows Then
            ' Each column passes through CheckDBNull with a type tag, so the value assigned to the
            ' typed property comes from CheckDBNull rather than straight from the reader.
            mAR_POS.ARParechnungsnr = CheckDBNull(dr("ARParechnungsnr"), enumObjectType.trLong)
            mAR_POS.ARParechnungspos = CheckDBNull(dr("ARParechnungspos"), enumObjectType.trLong)
            mAR_POS.ARPpositionsart = CheckDBNull(dr("ARPpositionsart"), enumObjectType.trString)
            mAR_POS.ARPtext = CheckDBNull(dr("ARPtext"), enumObjectType.trString)
            mAR_POS.ARPmwstkz = CheckDBNull(dr("ARPmwstkz"), enumObjectType.trBit)
            mAR_POS.ARPnetto = CheckDBNull(dr("ARPnetto"), enumObjectType.trDecimal)
            mAR_POS.ARPmwst = CheckDBNull(dr("ARPmwst"), enumObjectType.trDecimal)
            mAR_POS.ARPbrutto = CheckDBNull(dr("ARPbrutto"), enumObjectType.trDecimal)
            mAR_POS.ARPnettoEM = CheckDBNull(dr("ARPnettoEM"), enumObjectType.trDecimal)
            mAR_POS.ARPmwstEM = CheckDBNull(dr("ARPmwstEM"), enumObjectType.trDecimal)
            mAR_POS.ARPbruttoEM = CheckDBNull(dr("ARPbruttoEM"), enumObjectType.trDecimal)
            mAR_POS.ARPanteilproz = CheckDBNull(dr("ARPanteilproz"), enumObjectType.trDecimal)
            mAR_POS.ARPzahlbetrag = CheckDBNull(dr("ARPzahlbetrag"), enumObjectType.trDecimal)
            mAR_POS.ARPzahldatum = CheckDBNull(dr("ARPzahldatum"), enumObjectType.trDate)
            mAR_POS.ARPzinstage = CheckDBNull(dr("ARPzinstage"), enumObjectType.trLong)
            mAR_POS.ARPanzahl = CheckDBNull(dr("ARPanzahl"), enumObjectType.trDecimal)
            mAR_POS.ARPmeh = CheckDBNull(dr("ARPmeh"), enumObjectType.trString)
            mAR_POS.ARPpreis = CheckDBNull(dr("ARPpreis"), enumObjectType.trDecimal)
            mAR_POS.ARPkzEM = CheckDBNull(dr("ARPkzEM"), enumObjectType.trString)
            mAR_POS.ARPkzth = CheckDBNull(dr("ARPkzth"), enumObjectType.trString)
            mAR_POS.ARPloek = CheckDBNull(dr("ARPloek"), enumObjectType.trString)
            mAR_POS.ARPaeda = CheckDBNull(dr("ARPaeda"), enumObjectType.trDate)
            mAR_POS.ARPaeuser = CheckDBNull(dr("ARPaeuser"), enumObjectType.trString)
            mAR_POS.ARPerda = CheckDBNull(dr("ARPerda"), enumObjectType.trDate)
            mAR_POS.ARPeruser = CheckDBNull(dr("ARPeruser"), enumObjectType.trString)
        Else
            ' The caller gets Nothing instead of an empty object, which is also what makes the
            ' ARPaeda access in Update_AR_POS fail for a missing row.
            mAR_POS = Nothing
        End If
        dr.Close()
        Return mAR_POS
L0:
        ' The reader is closed here too, because an error between ExecuteReader and the normal
        ' Close would otherwise leave it open on gCnn.
        If dr IsNot Nothing AndAlso Not dr.IsClosed Then dr.Close()
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Read_AR_POS")
        Return Nothing
    End Function
    ''' <summary>
    ''' The ? name is not used for binding, since OleDb matches parameters by the order they are
    ''' added; Nothing is sent as an empty string.
    ''' </summary>
    Private Sub AddTextParameter(ByVal oc As OleDb.OleDbCommand, ByVal value As String)
        oc.Parameters.AddWithValue("?", If(value, ""))
    End Sub
    'Replace a double Quotes (") by an apostroph (') in string values
    Private Function Replace_Az(ByVal mAR_POS) As AR_POS
        ' Works on the object passed in, so the caller's instance is changed directly; e.g. a text
        ' 5" Rohr becomes 5' Rohr. ARPkzEM and ARPkzth are not touched, and both callers ignore
        ' the return value.
        mAR_POS.ARPpositionsart = Replace(mAR_POS.ARPpositionsart, Chr(34), "'")
        mAR_POS.ARPtext = Replace(mAR_POS.ARPtext, Chr(34), "'")
        mAR_POS.ARPmeh = Replace(mAR_POS.ARPmeh, Chr(34), "'")
        mAR_POS.ARPloek = Replace(mAR_POS.ARPloek, Chr(34), "'")
        mAR_POS.ARPaeuser = Replace(mAR_POS.ARPaeuser, Chr(34), "'")
        mAR_POS.ARPeruser = Replace(mAR_POS.ARPeruser, Chr(34), "'")
        Return mAR_POS
    End Function
    Public Property ARParechnungsnr() As Long
        Get
            Return Me.mARParechnungsnr
        End Get
        Set(ByVal Value As Long)
            Me.mARParechnungsnr = Value
        End Set
    End Property
    Public Property ARParechnungspos() As Long
        Get
            Return Me.mARParechnungspos
        End Get
        Set(ByVal Value As Long)
            Me.mARParechnungspos = Value
        End Set
    End Property
    Public Property ARPpositionsart() As String
        Get
            Return Me.mARPpositionsart
        End Get
        Set(ByVal Value As String)
            Me.mARPpositionsart = Value
        End Set
    End Property
    Public Property ARPtext() As String
        Get
            Return Me.mARPtext
        End Get
        Set(ByVal Value As String)
            Me.mARPtext = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by a Boolean field, so the setter treats any non-zero number as True and the getter
    ''' returns -1 for True; setting 1 reads back as -1, and that -1 is what Update and Insert
    ''' write.
    ''' </summary>
    Public Property ARPmwstkz() As Integer
        Get
            Return Me.mARPmwstkz
        End Get
        Set(ByVal Value As Integer)
            Me.mARPmwstkz = Value
        End Set
    End Property
    Public Property ARPnetto() As Decimal
        Get
            Return Me.mARPnetto
        End Get
        Set(ByVal Value As Decimal)
            Me.mARPnetto = Value
        End Set
    End Property
    Public Property ARPmwst() As Decimal
        Get
            Return Me.mARPmwst
        End Get
        Set(ByVal Value As Decimal)
            Me.mARPmwst = Value
        End Set
    End Property
    Public Property ARPbrutto() As Decimal
        Get
            Return Me.mARPbrutto
        End Get
        Set(ByVal Value As Decimal)
            Me.mARPbrutto = Value
        End Set
    End Property
    Public Property ARPanteilproz() As Decimal
        Get
            Return Me.mARPanteilproz
        End Get
        Set(ByVal Value As Decimal)
            Me.mARPanteilproz = Value
        End Set
    End Property
    Public Property ARPzahlbetrag() As Decimal
        Get
            Return Me.mARPzahlbetrag
        End Get
        Set(ByVal Value As Decimal)
            Me.mARPzahlbetrag = Value
        End Set
    End Property
    ''' <summary>
    ''' Written by Insert and Update between gAZ marks without StrFld, so its text form comes from
    ''' the default Date-to-String conversion.
    ''' </summary>
    Public Property ARPzahldatum() As Date
        Get
            Return Me.mARPzahldatum
        End Get
        Set(ByVal Value As Date)
            Me.mARPzahldatum = Value
        End Set
    End Property
    Public Property ARPzinstage() As Long
        Get
            Return Me.mARPzinstage
        End Get
        Set(ByVal Value As Long)
            Me.mARPzinstage = Value
        End Set
    End Property
    Public Property ARPanzahl() As Decimal
        Get
            Return Me.mARPanzahl
        End Get
        Set(ByVal Value As Decimal)
            Me.mARPanzahl = Value
        End Set
    End Property
    Public Property ARPmeh() As String
        Get
            Return Me.mARPmeh
        End Get
        Set(ByVal Value As String)
            Me.mARPmeh = Value
        End Set
    End Property
    Public Property ARPpreis() As Decimal
        Get
            Return Me.mARPpreis
        End Get
        Set(ByVal Value As Decimal)
            Me.mARPpreis = Value
        End Set
    End Property
    Public Property ARPloek() As String
        Get
            Return Me.mARPloek
        End Get
        Set(ByVal Value As String)
            Me.mARPloek = Value
        End Set
    End Property
    Public Property ARPaeda() As Date
        Get
            Return Me.mARPaeda
        End Get
        Set(ByVal Value As Date)
            Me.mARPaeda = Value
        End Set
    End Property
    ''' <summary>
    ''' Insert_AR_POS and Update_AR_POS always write gWinUser to this column, so a value set here
    ''' only lasts until the next save and the next read.
    ''' </summary>
    Public Property ARPaeuser() As String
        Get
            Return Me.mARPaeuser
        End Get
        Set(ByVal Value As String)
            Me.mARPaeuser = Value
        End Set
    End Property
    ''' <summary>
    ''' Insert_AR_POS writes Now, while Update_AR_POS writes back the value this property holds.
    ''' </summary>
    Public Property ARPerda() As Date
        Get
            Return Me.mARPerda
        End Get
        Set(ByVal Value As Date)
            Me.mARPerda = Value
        End Set
    End Property
    ''' <summary>
    ''' Insert_AR_POS writes gWinUser, while Update_AR_POS writes back the value this property
    ''' holds.
    ''' </summary>
    Public Property ARPeruser() As String
        Get
            Return Me.mARPeruser
        End Get
        Set(ByVal Value As String)
            Me.mARPeruser = Value
        End Set
    End Property
    ''' <summary>
    ''' Like the other Decimal amounts, this one is turned into SQL text through StrFld on insert
    ''' and update and is read back with the trDecimal tag.
    ''' </summary>
    Public Property ARPnettoEM() As Decimal
        Get
            Return Me.mARPnettoEM
        End Get
        Set(ByVal Value As Decimal)
            Me.mARPnettoEM = Value
        End Set
    End Property
    Public Property ARPmwstEM() As Decimal
        Get
            Return Me.mARPmwstEM
        End Get
        Set(ByVal Value As Decimal)
            Me.mARPmwstEM = Value
        End Set
    End Property
    Public Property ARPbruttoEM() As Decimal
        Get
            Return Me.mARPbruttoEM
        End Get
        Set(ByVal Value As Decimal)
            Me.mARPbruttoEM = Value
        End Set
    End Property
    ''' <summary>
    ''' Sent as a text parameter on insert and update; unlike the other text fields, Replace_Az does
    ''' not change double quotes in it.
    ''' </summary>
    Public Property ARPkzEM() As String
        Get
            Return Me.mARPkzEM
        End Get
        Set(ByVal Value As String)
            Me.mARPkzEM = Value
        End Set
    End Property
    Public Property ARPkzth() As String
        Get
            Return Me.mARPkzth
        End Get
        Set(ByVal Value As String)
            Me.mARPkzth = Value
        End Set
    End Property
End Class
