' Maps one row of the KAMP table to an object and holds the insert, update, delete and lookup
' operations for that row, all over the shared OleDb connection gCnn. The write methods act on the
' object passed as an argument, not on the instance they are called on. Errors raised while they
' run are shown in a message box and the method returns False. Update_KAMP first calls Read_KAMP
' to fetch the stored row and lets CheckAEDA compare its change timestamp with the caller's before
' writing. Insert and update set the change-audit columns themselves from Now and gWinUser.
Imports System.Data.OleDb
Imports System.Math
Imports GCON.syFunktionen
Imports GCON.syKonstanten
Public Class KAMP
    Private mKPkid As Long
    Private mKPbezeichnung As String
    Private mKPbemerkungen As String
    Private mKPprojektnr As Long
    Private mKPgattung As String
    Private mKPmedium As String
    Private mKPrubrik As String
    Private mKPformat As String
    Private mKPtel As String
    Private mKPmail As String
    Private mKPkennwort As String
    Private mKPdatvon As Date
    Private mKPdatbis As Date
    ''' <summary>
    ''' Held as Boolean, although the KPaktiv property exposes it as Integer; the conversion is
    ''' described at that property.
    ''' </summary>
    Private mKPaktiv As Boolean
    Private mKPinout As String
    Private mKPaeda As Date
    Private mKPaeuser As String
    Private mKPerda As Date
    Private mKPeruser As String
    Private mKPappid As String
    Private mKPtenant As String
    Private mKPclient As String

    ''' <summary>
    ''' Deletes the row whose KPkid matches the given object's key; no other property of mKAMP is
    ''' used. It returns OleCommand's result, or False after a message box if an error is raised.
    ''' </summary>
    Public Function Delete_KAMP(ByVal mKAMP As KAMP) As Boolean
        ' Any runtime error jumps to L0. The success path returns before the label, so L0 runs
        ' only on error.
        On Error GoTo L0
        Dim cmd As OleDbCommand
        Dim cmdstring As String

        cmdstring = "DELETE FROM KAMP WHERE KPkid = " & mKAMP.KPkid
        cmd = New OleDbCommand(cmdstring, gCnn)


        If Not OleCommand(cmd, "KAMP") Then Return False
        Return True

L0:     MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_KAMP")
        Return False
    End Function
    ''' <summary>
    ''' Writes all persisted columns of mKAMP back to its row, but only after CheckAEDA accepts the
    ''' stored and supplied change timestamps. It returns False on rejection, on a False from
    ''' OleCommand, or after a message box on error.
    ''' </summary>
    Public Function Update_KAMP(ByVal mKAMP As KAMP) As Boolean
        Dim cmdstring As String
        Dim inKAMP As New KAMP
        Dim cmd As OleDbCommand

        On Error GoTo L0
        ' Fetches the stored row. If none exists, Read_KAMP returns Nothing, the KPaeda access
        ' below then raises, and the handler at L0 reports it and returns False.
        inKAMP = inKAMP.Read_KAMP(mKAMP.KPkid)

        ' Stops without writing when CheckAEDA rejects the pair, stored timestamp first and
        ' caller's second; Update_KAMP shows no message of its own in that case.
        If Not CheckAEDA(inKAMP.KPaeda, mKAMP.KPaeda) Then Return False

        ' Replace evtl. vorhandener Anführungszeichen mit Hochkommas
        Replace_Az(mKAMP)
        ' OleDb binds the ? placeholders by position, not by the @names used below. The 20
        ' parameters must therefore be added in exactly this order, with the key appearing twice:
        ' once in the SET list and once for WHERE.
        cmdstring = "UPDATE KAMP set " &
                    "KPkid = ?" &
                    ", KPbezeichnung = ?" &
                    ", KPbemerkungen = ?" &
                    ", KPprojektnr = ?" &
                    ", KPgattung = ?" &
                    ", KPmedium = ?" &
                    ", KPrubrik = ?" &
                    ", KPformat = ?" &
                    ", KPtel = ?" &
                    ", KPmail = ?" &
                    ", KPkennwort = ?" &
                    ", KPdatvon = ?" &
                    ", KPdatbis = ?" &
                    ", KPaktiv = ?" &
                    ", KPinout = ?" &
                    ", KPaeda = ?" &
                    ", KPaeuser = ?" &
                    ", KPerda = ?" &
                    ", KPeruser = ?" &
                    "  WHERE KPkid = ?"

        cmd = New OleDbCommand(cmdstring, gCnn)
        cmd.Parameters.AddWithValue("@KPkid", mKAMP.KPkid)
        cmd.Parameters.AddWithValue("@KPbezeichnung", If(mKAMP.KPbezeichnung, ""))
        cmd.Parameters.AddWithValue("@KPbemerkungen", If(mKAMP.KPbemerkungen, ""))
        cmd.Parameters.AddWithValue("@KPprojektnr", mKAMP.KPprojektnr)
        cmd.Parameters.AddWithValue("@KPgattung", If(mKAMP.KPgattung, ""))
        cmd.Parameters.AddWithValue("@KPmedium", If(mKAMP.KPmedium, ""))
        cmd.Parameters.AddWithValue("@KPrubrik", If(mKAMP.KPrubrik, ""))
        cmd.Parameters.AddWithValue("@KPformat", If(mKAMP.KPformat, ""))
        cmd.Parameters.AddWithValue("@KPtel", If(mKAMP.KPtel, ""))
        cmd.Parameters.AddWithValue("@KPmail", If(mKAMP.KPmail, ""))
        cmd.Parameters.AddWithValue("@KPkennwort", If(mKAMP.KPkennwort, ""))
        ' Dates are sent as text produced by CStr under the current culture, which leaves the
        ' conversion to the database provider.
        cmd.Parameters.AddWithValue("@KPdatvon", CStr(mKAMP.KPdatvon))
        cmd.Parameters.AddWithValue("@KPdatbis", CStr(mKAMP.KPdatbis))
        ' KPaktiv is read through the Integer property, so True is sent as -1 and False as 0.
        cmd.Parameters.AddWithValue("@KPaktiv", mKAMP.KPaktiv)
        cmd.Parameters.AddWithValue("@KPinout", If(mKAMP.KPinout, ""))
        ' The change timestamp and user are always replaced with the current time and Windows
        ' user. These are the values the next update's CheckAEDA comparison will see.
        cmd.Parameters.AddWithValue("@KPaeda", CStr(Now))
        cmd.Parameters.AddWithValue("@KPaeuser", If(gWinUser, ""))
        ' The creation timestamp and user are written back from the object as they stand. A caller
        ' should pass an object loaded from the database, otherwise these columns receive whatever
        ' the object holds.
        cmd.Parameters.AddWithValue("@KPerda", CStr(mKAMP.KPerda))
        cmd.Parameters.AddWithValue("@KPeruser", If(mKAMP.KPeruser, ""))
        ' This second binding of the key serves the WHERE clause. Since the SET list assigns KPkid
        ' its own value, the key cannot change through this method.
        cmd.Parameters.AddWithValue("@KPkidWhere", mKAMP.KPkid)
        ' A False from OleCommand is passed straight through; no message is shown here.
        If Not OleCommand(cmd, "KAMP") Then Return False
        Return True

L0:     MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update KAMP")
        Return False
    End Function
    ''' <summary>
    ''' Adds mKAMP as a new row, with the key taken from the object. It returns False on a False
    ''' from OleCommand or after a message box on error.
    ''' </summary>
    Public Function Insert_KAMP(ByVal mKAMP As KAMP) As Boolean
        Dim cmd As OleDbCommand
        Dim cmdstring As String

        On Error GoTo L0
        ' Replace evtl. vorhandener Anführungszeichen mit Hochkommas
        Replace_Az(mKAMP)

        ' There are 19 placeholders matched by position to the 19 parameters below. Changing the
        ' column list means changing both in the same order.
        cmdstring = "INSERT INTO KAMP " &
                    "(KPkid, KPbezeichnung, KPbemerkungen, KPprojektnr, KPgattung, " &
                    "KPmedium, KPrubrik, KPformat, KPtel, KPmail, " &
                    "KPkennwort, KPdatvon, KPdatbis, KPaktiv, KPinout, " &
                    "KPaeda, KPaeuser, KPerda, KPeruser) " &
                    "VALUES (" &
                    "?, ?, ?, ?, ?, " &
                    "?, ?, ?, ?, ?, " &
                    "?, ?, ?, ?, ?, " &
                    "?, ?, ?, ?)"

        cmd = New OleDbCommand(cmdstring, gCnn)
        ' KPkid is supplied by the caller; the insert does not generate a key.
        cmd.Parameters.AddWithValue("@KPkid", mKAMP.KPkid)
        cmd.Parameters.AddWithValue("@KPbezeichnung", If(mKAMP.KPbezeichnung, ""))
        cmd.Parameters.AddWithValue("@KPbemerkungen", If(mKAMP.KPbemerkungen, ""))
        cmd.Parameters.AddWithValue("@KPprojektnr", mKAMP.KPprojektnr)
        cmd.Parameters.AddWithValue("@KPgattung", If(mKAMP.KPgattung, ""))
        cmd.Parameters.AddWithValue("@KPmedium", If(mKAMP.KPmedium, ""))
        cmd.Parameters.AddWithValue("@KPrubrik", If(mKAMP.KPrubrik, ""))
        cmd.Parameters.AddWithValue("@KPformat", If(mKAMP.KPformat, ""))
        cmd.Parameters.AddWithValue("@KPtel", If(mKAMP.KPtel, ""))
        cmd.Parameters.AddWithValue("@KPmail", If(mKAMP.KPmail, ""))
        cmd.Parameters.AddWithValue("@KPkennwort", If(mKAMP.KPkennwort, ""))
        cmd.Parameters.AddWithValue("@KPdatvon", CStr(mKAMP.KPdatvon))
        cmd.Parameters.AddWithValue("@KPdatbis", CStr(mKAMP.KPdatbis))
        cmd.Parameters.AddWithValue("@KPaktiv", mKAMP.KPaktiv)
        cmd.Parameters.AddWithValue("@KPinout", If(mKAMP.KPinout, ""))
        ' Both the creation and the change audit columns get the same current time and Windows
        ' user, ignoring any values set on mKAMP.
        cmd.Parameters.AddWithValue("@KPaeda", CStr(Now))
        cmd.Parameters.AddWithValue("@KPaeuser", If(gWinUser, ""))
        cmd.Parameters.AddWithValue("@KPerda", CStr(Now))
        cmd.Parameters.AddWithValue("@KPeruser", If(gWinUser, ""))
        If Not OleCommand(cmd, "KAMP") Then Return False
        Return True
' DupKeyError inspects only the error text. A duplicate KPkid therefore gets its own message,
' while any other error shows its number and description.
L0:     If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert KAMP")
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert KAMP")
        Return False
    End Function
    ''' <summary>
    ''' Loads the row with the given KPkid into a new KAMP, independent of the instance it is called
    ''' on. It returns Nothing when no row matches or an error is raised.
    ''' </summary>
    Public Function Read_KAMP(ByVal nKPkid As Long) As KAMP
        ' Kontaktperson lesen und zurueckgeben
        Dim cmd As OleDbCommand
        Dim strSQL As String
        Dim reader As OleDbDataReader
        Dim KAMP As New KAMP

        On Error GoTo L0
        strSQL = "SELECT * FROM KAMP WHERE KPkid = " & nKPkid
        cmd = New OleDbCommand(strSQL, gCnn)

        reader = cmd.ExecuteReader()
        ' Read is called once before HasRows, so only the first matching row is mapped. HasRows
        ' tells whether the result set had any row at all.
        reader.Read()
        If reader.HasRows Then
            KAMP.KPkid = CheckDBNull(reader("KPkid"), enumObjectType.LongType)
            KAMP.KPbezeichnung = CheckDBNull(reader("KPbezeichnung"), enumObjectType.StrType)
            KAMP.KPbemerkungen = CheckDBNull(reader("KPbemerkungen"), enumObjectType.StrType)
            KAMP.KPprojektnr = CheckDBNull(reader("KPprojektnr"), enumObjectType.LongType)
            KAMP.KPgattung = CheckDBNull(reader("KPgattung"), enumObjectType.StrType)
            KAMP.KPmedium = CheckDBNull(reader("KPmedium"), enumObjectType.StrType)
            KAMP.KPrubrik = CheckDBNull(reader("KPrubrik"), enumObjectType.StrType)
            KAMP.KPformat = CheckDBNull(reader("KPformat"), enumObjectType.StrType)
            KAMP.KPtel = CheckDBNull(reader("KPtel"), enumObjectType.StrType)
            KAMP.KPmail = CheckDBNull(reader("KPmail"), enumObjectType.StrType)
            KAMP.KPkennwort = CheckDBNull(reader("KPkennwort"), enumObjectType.StrType)
            KAMP.KPdatvon = CheckDBNull(reader("KPdatvon"), enumObjectType.DateType)
            KAMP.KPdatbis = CheckDBNull(reader("KPdatbis"), enumObjectType.DateType)
            ' The value passes through the Integer property, so a stored true ends up True in the
            ' field and reads back as -1 through the property.
            KAMP.KPaktiv = CheckDBNull(reader("KPaktiv"), enumObjectType.BoolType)
            KAMP.KPinout = CheckDBNull(reader("KPinout"), enumObjectType.StrType)
            KAMP.KPaeda = CheckDBNull(reader("KPaeda"), enumObjectType.DateType)
            KAMP.KPaeuser = CheckDBNull(reader("KPaeuser"), enumObjectType.StrType)
            KAMP.KPerda = CheckDBNull(reader("KPerda"), enumObjectType.DateType)
            KAMP.KPeruser = CheckDBNull(reader("KPeruser"), enumObjectType.StrType)
        Else
            KAMP = Nothing
        End If
        ' The reader is closed on both the found and not-found paths. The handler at L0 closes it
        ' only if it is still open.
        reader.Close()
        Return KAMP
L0:
        ' The reader is still Nothing if ExecuteReader itself failed, hence the IsNot Nothing
        ' check.
        If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
        MsgBox(Str(Err.Number) + " " + Err.Description, MsgBoxStyle.Critical, "Fehler in Read_KAMP")
        Return Nothing
    End Function
    ''' <summary>
    ''' Shared lookup by e-mail address, with the address bound as a parameter. When several rows
    ''' share the address, only the first one the database returns is mapped. No match or an error
    ''' gives Nothing.
    ''' </summary>
    Public Shared Function Read_KAMP_mail(ByVal nKPmail As String) As KAMP
        ' Kontaktperson lesen und Objekt zurueckgeben mit Mailadresse (nKPmail)
        Dim cmd As OleDbCommand
        Dim strSQL As String
        Dim reader As OleDbDataReader
        Dim KAMP As New KAMP

        On Error GoTo L0
        strSQL = "SELECT * FROM KAMP WHERE KPmail = ?"
        cmd = New OleDbCommand(strSQL, gCnn)
        ' A Nothing address is searched as an empty string.
        cmd.Parameters.AddWithValue("@KPmail", If(nKPmail, ""))

        reader = cmd.ExecuteReader()
        reader.Read()
        If reader.HasRows Then
            KAMP.KPkid = CheckDBNull(reader("KPkid"), enumObjectType.LongType)
            KAMP.KPbezeichnung = CheckDBNull(reader("KPbezeichnung"), enumObjectType.StrType)
            KAMP.KPbemerkungen = CheckDBNull(reader("KPbemerkungen"), enumObjectType.StrType)
            KAMP.KPprojektnr = CheckDBNull(reader("KPprojektnr"), enumObjectType.LongType)
            KAMP.KPgattung = CheckDBNull(reader("KPgattung"), enumObjectType.StrType)
            KAMP.KPmedium = CheckDBNull(reader("KPmedium"), enumObjectType.StrType)
            KAMP.KPrubrik = CheckDBNull(reader("KPrubrik"), enumObjectType.StrType)
            KAMP.KPformat = CheckDBNull(reader("KPformat"), enumObjectType.StrType)
            KAMP.KPtel = CheckDBNull(reader("KPtel"), enumObjectType.StrType)
            KAMP.KPmail = CheckDBNull(reader("KPmail"), enumObjectType.StrType)
            KAMP.KPkennwort = CheckDBNull(reader("KPkennwort"), enumObjectType.StrType)
            KAMP.KPdatvon = CheckDBNull(reader("KPdatvon"), enumObjectType.DateType)
            KAMP.KPdatbis = CheckDBNull(reader("KPdatbis"), enumObjectType.DateType)
            KAMP.KPaktiv = CheckDBNull(reader("KPaktiv"), enumObjectType.BoolType)
            KAMP.KPinout = CheckDBNull(reader("KPinout"), enumObjectType.StrType)
            KAMP.KPaeda = CheckDBNull(reader("KPaeda"), enumObjectType.DateType)
            KAMP.KPaeuser = CheckDBNull(reader("KPaeuser"), enumObjectType.StrType)
            KAMP.KPerda = CheckDBNull(reader("KPerda"), enumObjectType.DateType)
            KAMP.KPeruser = CheckDBNull(reader("KPeruser"), enumObjectType.StrType)
        Else
            KAMP = Nothing
        End If
        reader.Close()
        Return KAMP
L0:
        If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
        MsgBox(Str(Err.Number) + " " + Err.Description, MsgBoxStyle.Critical, "Fehler in Read_KAMP_mail")
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces every double quote with a single quote in six text fields of the passed object,
    ''' changing it in place since KAMP is a class. The other text fields, such as KPgattung and
    ''' KPkennwort, are left as they are. Example: a name entered as Firma "Nord" is stored as Firma
    ''' 'Nord'.
    ''' </summary>
    Private Function Replace_Az(ByVal mKAMP As KAMP) As KAMP

        mKAMP.KPaeuser = Replace(mKAMP.KPaeuser, Chr(34), "'")
        mKAMP.KPeruser = Replace(mKAMP.KPeruser, Chr(34), "'")

        mKAMP.KPbezeichnung = Replace(mKAMP.KPbezeichnung, Chr(34), "'")
        mKAMP.KPbemerkungen = Replace(mKAMP.KPbemerkungen, Chr(34), "'")
        mKAMP.KPtel = Replace(mKAMP.KPtel, Chr(34), "'")
        mKAMP.KPmail = Replace(mKAMP.KPmail, Chr(34), "'")

        Return mKAMP
    End Function


#Region "Eigenschaften"

    Public Property KPkid() As Long
        Get
            Return mKPkid
        End Get
        Set(ByVal Value As Long)
            mKPkid = Value
        End Set
    End Property
    Public Property KPbezeichnung() As String
        Get
            Return mKPbezeichnung
        End Get
        Set(ByVal Value As String)
            mKPbezeichnung = Value
        End Set
    End Property
    Public Property KPbemerkungen() As String
        Get
            Return mKPbemerkungen
        End Get
        Set(ByVal Value As String)
            mKPbemerkungen = Value
        End Set
    End Property
    Public Property KPprojektnr() As Long
        Get
            Return mKPprojektnr
        End Get
        Set(ByVal Value As Long)
            mKPprojektnr = Value
        End Set
    End Property
    Public Property KPgattung() As String
        Get
            Return mKPgattung
        End Get
        Set(ByVal Value As String)
            mKPgattung = Value
        End Set
    End Property
    Public Property KPmedium() As String
        Get
            Return mKPmedium
        End Get
        Set(ByVal Value As String)
            mKPmedium = Value
        End Set
    End Property
    Public Property KPrubrik() As String
        Get
            Return mKPrubrik
        End Get
        Set(ByVal Value As String)
            mKPrubrik = Value
        End Set
    End Property
    Public Property KPformat() As String
        Get
            Return mKPformat
        End Get
        Set(ByVal Value As String)
            mKPformat = Value
        End Set
    End Property
    Public Property KPtel() As String
        Get
            Return mKPtel
        End Get
        Set(ByVal Value As String)
            mKPtel = Value
        End Set
    End Property
    Public Property KPmail() As String
        Get
            Return mKPmail
        End Get
        Set(ByVal Value As String)
            mKPmail = Value
        End Set
    End Property
    Public Property KPkennwort() As String
        Get
            Return mKPkennwort
        End Get
        Set(ByVal Value As String)
            mKPkennwort = Value
        End Set
    End Property
    Public Property KPdatvon() As Date
        Get
            Return mKPdatvon
        End Get
        Set(ByVal Value As Date)
            mKPdatvon = Value
        End Set
    End Property
    Public Property KPdatbis() As Date
        Get
            Return mKPdatbis
        End Get
        Set(ByVal Value As Date)
            mKPdatbis = Value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the Boolean field as Integer. CInt gives -1 for True and 0 for False. Setting any
    ''' nonzero value, for example 1 or -1, stores True, and 0 stores False.
    ''' </summary>
    Public Property KPaktiv() As Integer
        Get
            Return CInt(mKPaktiv)
        End Get
        Set(ByVal Value As Integer)
            mKPaktiv = Value
        End Set
    End Property
    Public Property KPinout() As String
        Get
            Return mKPinout
        End Get
        Set(ByVal Value As String)
            mKPinout = Value
        End Set
    End Property
    Public Property KPaeda() As Date
        Get
            Return mKPaeda
        End Get
        Set(ByVal Value As Date)
            mKPaeda = Value
        End Set
    End Property
    Public Property KPaeuser() As String
        Get
            Return mKPaeuser
        End Get
        Set(ByVal Value As String)
            mKPaeuser = Value
        End Set
    End Property
    Public Property KPerda() As Date
        Get
            Return mKPerda
        End Get
        Set(ByVal Value As Date)
            mKPerda = Value
        End Set
    End Property
    Public Property KPeruser() As String
        Get
            Return mKPeruser
        End Get
        Set(ByVal Value As String)
            mKPeruser = Value
        End Set
    End Property
    Public Property KPappid() As String
        Get
            Return mKPappid
        End Get
        Set(ByVal Value As String)
            mKPappid = Value
        End Set
    End Property
    Public Property KPtenant() As String
        Get
            Return mKPtenant
        End Get
        Set(ByVal Value As String)
            mKPtenant = Value
        End Set
    End Property
    Public Property KPclient() As String
        Get
            Return mKPclient
        End Get
        Set(ByVal Value As String)
            mKPclient = Value
        End Set
    End Property

#End Region

#Region "Bezeichnungen lesen"

    ''' <summary>
    ''' Returns KPbezeichnung for one KPkid, or an empty string when no row matches or an error is
    ''' raised.
    ''' </summary>
    Public Shared Function GetF_KPbezeichnung(ByVal nKPkid As Long) As String

        ' KPbezeichnung gelesen und zurueckgegeben. Wenn nicht gefunden, dann ""
        Dim cmd As OleDbCommand
        Dim strSQL As String
        Dim reader As OleDbDataReader

        On Error GoTo L0
        strSQL = "Select KPbezeichnung from KAMP" &
             " WHERE KPkid = " & nKPkid & ";"
        cmd = New OleDbCommand(strSQL, gCnn)
        reader = cmd.ExecuteReader()

        ' The loop body returns on its first pass, so at most one row is read; the loop acts as a
        ' check for whether a row exists.
        Do While reader.Read()
            Dim strTmp As String
            strTmp = CheckDBNull(reader("KPbezeichnung"), enumObjectType.StrType)
            reader.Close()
            Return strTmp
        Loop
        reader.Close()
        Return ""
L0:
        ' The reader may still be Nothing if ExecuteReader failed, so it is closed only when it
        ' exists and is open.
        If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
        MsgBox(Str(Err.Number) + " " + Err.Description, MsgBoxStyle.Critical, "Fehler in Get_KPbezeichnung")
        Return ""
    End Function

#End Region

End Class
