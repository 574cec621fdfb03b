' Holds one flat row of the ZREPORT4 table, with project, contract, buyer, contact, guarantee and
' unit data in private fields behind plain properties, and writes or removes such rows through the
' connection gCnn. A caller fills an instance through the properties and passes it to
' Insert_ZREPORT4, which binds every property as a positional parameter of one INSERT statement.
' Delete_ZREPORT4 removes rows by project number. Both methods hand their command to OleCommand
' with the table name, show errors in a message box instead of throwing, and return False on
' failure. Neither method reads the fields of the instance it is called on, only those of the
' object passed in.
Imports GCON

''' <summary>
''' There is no constructor, so a fresh instance has Nothing in every String field, zero in the
''' numeric fields, False in the Boolean and the default Date value in the dates until the caller
''' sets them.
''' </summary>
Public Class ZREPORT4

    ''' <summary>
    ''' Project number. It is the only value Delete_ZREPORT4 uses to pick rows.
    ''' </summary>
    Private mPJprojektnr As Long
    Private mPJname As String
    Private mPJkurzzeichen As String
    Private mKVKvertragsnr As Long
    Private mKVKsteuertyp As String
    Private mKVKwbf As String
    Private mTops As String
    Private mKaeufer As String
    Private mAnschrift As String
    Private mADtelp As String
    Private mADtelf As String
    Private mADmobil1 As String
    Private mADmobil2 As String
    Private mADemail As String
    ''' <summary>
    ''' One of three Date fields. If never set, it keeps the default Date value, and Insert_ZREPORT4
    ''' still writes its text.
    ''' </summary>
    Private mKVdatU As Date
    Private mTopTG As String
    Private mBGart As String
    Private mBGbank As String
    Private mBGbetrag As Decimal
    Private mBGdatE As Date
    Private mBGdatA As Date
    Private mBGeinmal As Decimal
    ''' <summary>
    ''' Stored as Boolean but exposed through the Integer property BGus, so reads and writes go
    ''' through VB's Boolean and Integer conversions.
    ''' </summary>
    Private mBGus As Boolean
    Private mKVKbemerkungen As String
    Private mKVKobjadresse As String
    Private mKVKgarantie As String
    Private mADtelmail As String
    Private mKVKunterschrift As String
    Private mKVKuebergabe As String
    ''' <summary>
    ''' Stored as Integer while the AnzTops property takes and returns Long.
    ''' </summary>
    Private mAnzTops As Integer
    Private mTopGeschoss As String
    Private mTopsPar As String
    Private mADuid As String
    Private mTelefon As String
    Private mEmail As String
    Private mStrasse As String
    Private mPlz As String
    Private mOrt As String
    Private mAnrede As String
    Private mTitel As String
    Private mVorname As String
    Private mNachname As String
    Private mBaulos As String
    Private mTopsTG2 As String
    Private mTopsRest As String
    Private mSort As String
    Private mKAnrede As String
    Private mKTitel As String
    Private mKVorname As String
    Private mKNachname As String
    Private mKStrasse As String
    Private mKOrt As String
    Private mKEmail As String
    Private mKtelefon As String
    Private mAdressherkunft As String
    Private mBindung As String
    ''' <summary>
    ''' Steuerprozent and the three KVK amounts below are Decimals, and Insert_ZREPORT4 passes each
    ''' through StrFld.
    ''' </summary>
    Private mSteuerprozent As Decimal
    Private mADsprache As String
    Private mKVKnfl As Decimal
    ''' <summary>
    ''' Kept as a String, unlike the Date fields, so Insert_ZREPORT4 writes it unchanged (empty if
    ''' Nothing).
    ''' </summary>
    Private mKVKdatum As String
    Private mKVKbruttoPlan As Decimal
    Private mKVKbruttoIst As Decimal

    ''' <summary>
    ''' Accepts any Object and reads PJprojektnr from it at run time. An object without that member
    ''' raises an error that is caught below and reported instead of thrown.
    ''' </summary>
    Public Function Delete_ZREPORT4(mZREPORT4 As Object) As Boolean
        ' Any run-time error in the body, including late-binding failures, jumps to Err_execute,
        ' which makes the function return False.
        On Error GoTo Err_execute
        Dim strSQL As String
        Dim cmd As OleDb.OleDbCommand

        ' Every row carrying the given project number is removed, not only one contract's row,
        ' because no other column restricts the WHERE clause.
        strSQL = "DELETE FROM ZREPORT4 WHERE PJprojektnr = ?"

        cmd = New OleDb.OleDbCommand(strSQL, gCnn)
        ' OleDb binds ? placeholders by position, so the parameter name is only a label. This
        ' single parameter fills the single placeholder.
        cmd.Parameters.AddWithValue("@PJprojektnr", mZREPORT4.PJprojektnr)
        ' When OleCommand reports failure, the function exits with its default value False and
        ' shows no message of its own.
        If Not OleCommand(cmd, "ZREPORT4") Then Exit Function

        Delete_ZREPORT4 = True
        Exit Function

        Err_execute:
        ' Errors that reach here get a message with the error number and description, and the
        ' caller receives False.
        MsgBox(Err.Number & " " + Err.Description, vbCritical, "Fehler in Delete_ZREPORT4")
        Delete_ZREPORT4 = False
    End Function

    ''' <summary>
    ''' Reads every value from the mZREPORT4 argument, not from Me, and returns True only when
    ''' OleCommand reports success.
    ''' </summary>
    Public Function Insert_ZREPORT4(mZREPORT4 As ZREPORT4) As Boolean
        On Error GoTo Err_execute
        Dim strSQL As String
        Dim cmd As OleDb.OleDbCommand
        ' The column list names 62 columns, and the VALUES part supplies 62 placeholders as six
        ' rows of ten plus two. Adding or removing a column means changing the placeholder count
        ' and the parameter at the same position below, because binding is purely positional.
        strSQL = "INSERT INTO ZREPORT4 (" &
             "PJprojektnr, " &
             "PJname, " &
             "PJkurzzeichen, " &
             "KVKvertragsnr, " &
             "KVKsteuertyp, " &
             "KVKwbf, " &
             "KVKbemerkungen, " &
             "KVKobjadresse, " &
             "KVKgarantie, " &
             "ADtelmail, " &
             "KVKunterschrift, " &
             "KVKuebergabe, " &
             "AnzTops, " &
             "Tops, " &
             "TopsPar, " &
             "TopGeschoss, " &
             "Kaeufer, " &
             "ADsprache, " &
             "Anschrift, " &
             "ADtelp, " &
             "ADtelf, " &
             "ADmobil1, " &
             "ADmobil2, " &
             "ADemail, " &
             "ADuid, " &
             "TopTG, " &
             "KVdatU, " &
             "BGart, " &
             "BGbank, " &
             "BGbetrag, " &
             "BGdatE, " &
             "BGdatA, " &
             "BGeinmal, " &
             "Telefon, " &
             "Email, " &
             "Strasse, " &
             "Plz, " &
             "Ort, " &
             "Anrede, " &
             "Titel, " &
             "Vorname, " &
             "Nachname, " &
             "Baulos, " &
             "TopsTG2, " &
             "TopsRest, " &
             "Sort, " &
             "KAnrede, " &
             "KTitel, " &
             "KVorname, " &
             "KNachname, " &
             "KStrasse, " &
             "KOrt, " &
             "KEmail, " &
             "KTelefon, " &
             "Adressherkunft, " &
             "Bindung, " &
             "Steuerprozent, " &
             "KVKdatum, " &
             "KVKnfl, " &
             "KVKbruttoPlan, " &
             "KVKbruttoIST, " &
             "BGus " &
             ") VALUES (" &
             "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
             "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
             "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
             "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
             "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
             "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
             "?, ?" &
             ")"

        ' The command runs on gCnn, which is shared with Delete_ZREPORT4, so both act on the same
        ' connection.
        cmd = New OleDb.OleDbCommand(strSQL, gCnn)
        ' Parameters must be added in exactly the column order above. For example, BGbetrag is the
        ' 30th column and must be the 30th AddWithValue.
        With cmd.Parameters
            ' Whole numbers are sent as text through CStr. A project number of 1234 becomes the
            ' string "1234", and the database converts it for the column.
            .AddWithValue("@PJprojektnr", CStr(mZREPORT4.PJprojektnr))
            ' If(x, "") replaces a Nothing string with an empty one. An OleDb parameter whose
            ' value is Nothing counts as missing and makes the command fail.
            .AddWithValue("@PJname", If(mZREPORT4.PJname, ""))
            .AddWithValue("@PJkurzzeichen", If(mZREPORT4.PJkurzzeichen, ""))
            .AddWithValue("@KVKvertragsnr", CStr(mZREPORT4.KVKvertragsnr))
            .AddWithValue("@KVKsteuertyp", If(mZREPORT4.KVKsteuertyp, ""))
            .AddWithValue("@KVKwbf", If(mZREPORT4.KVKwbf, ""))
            .AddWithValue("@KVKbemerkungen", If(mZREPORT4.KVKbemerkungen, ""))
            .AddWithValue("@KVKobjadresse", If(mZREPORT4.KVKobjadresse, ""))
            .AddWithValue("@KVKgarantie", If(mZREPORT4.KVKgarantie, ""))
            .AddWithValue("@ADtelmail", If(mZREPORT4.ADtelmail, ""))
            .AddWithValue("@KVKunterschrift", If(mZREPORT4.KVKunterschrift, ""))
            .AddWithValue("@KVKuebergabe", If(mZREPORT4.KVKuebergabe, ""))
            ' AnzTops arrives as a Long from the property and is sent as its decimal text.
            .AddWithValue("@AnzTops", CStr(mZREPORT4.AnzTops))
            .AddWithValue("@Tops", If(mZREPORT4.Tops, ""))
            .AddWithValue("@TopsPar", If(mZREPORT4.TopsPar, ""))
            .AddWithValue("@TopGeschoss", If(mZREPORT4.TopGeschoss, ""))
            .AddWithValue("@Kaeufer", If(mZREPORT4.Kaeufer, ""))
            .AddWithValue("@ADsprache", If(mZREPORT4.ADsprache, ""))
            .AddWithValue("@Anschrift", If(mZREPORT4.Anschrift, ""))
            .AddWithValue("@ADtelp", If(mZREPORT4.ADtelp, ""))
            .AddWithValue("@ADtelf", If(mZREPORT4.ADtelf, ""))
            .AddWithValue("@ADmobil1", If(mZREPORT4.ADmobil1, ""))
            .AddWithValue("@ADmobil2", If(mZREPORT4.ADmobil2, ""))
            .AddWithValue("@ADemail", If(mZREPORT4.ADemail, ""))
            .AddWithValue("@ADuid", If(mZREPORT4.ADuid, ""))
            .AddWithValue("@TopTG", If(mZREPORT4.TopTG, ""))
            ' CStr formats the date with the current culture's settings. An unset date still
            ' produces text from the default Date value, not an empty string.
            .AddWithValue("@KVdatU", CStr(mZREPORT4.KVdatU))
            .AddWithValue("@BGart", If(mZREPORT4.BGart, ""))
            .AddWithValue("@BGbank", If(mZREPORT4.BGbank, ""))
            ' Every Decimal property (BGbetrag, BGeinmal, Steuerprozent, KVKnfl, KVKbruttoPlan,
            ' KVKbruttoIst) is formatted by StrFld, not CStr.
            .AddWithValue("@BGbetrag", StrFld(mZREPORT4.BGbetrag))
            ' The BGdatE and BGdatA dates use the same culture-dependent CStr conversion as
            ' KVdatU.
            .AddWithValue("@BGdatE", CStr(mZREPORT4.BGdatE))
            .AddWithValue("@BGdatA", CStr(mZREPORT4.BGdatA))
            .AddWithValue("@BGeinmal", StrFld(mZREPORT4.BGeinmal))
            .AddWithValue("@Telefon", If(mZREPORT4.Telefon, ""))
            .AddWithValue("@Email", If(mZREPORT4.Email, ""))
            .AddWithValue("@Strasse", If(mZREPORT4.Strasse, ""))
            .AddWithValue("@Plz", If(mZREPORT4.Plz, ""))
            .AddWithValue("@Ort", If(mZREPORT4.Ort, ""))
            .AddWithValue("@Anrede", If(mZREPORT4.Anrede, ""))
            .AddWithValue("@Titel", If(mZREPORT4.Titel, ""))
            .AddWithValue("@Vorname", If(mZREPORT4.Vorname, ""))
            .AddWithValue("@Nachname", If(mZREPORT4.Nachname, ""))
            .AddWithValue("@Baulos", If(mZREPORT4.Baulos, ""))
            .AddWithValue("@TopsTG2", If(mZREPORT4.TopsTG2, ""))
            .AddWithValue("@TopsRest", If(mZREPORT4.TopsRest, ""))
            .AddWithValue("@Sort", If(mZREPORT4.Sort, ""))
            .AddWithValue("@KAnrede", If(mZREPORT4.KAnrede, ""))
            .AddWithValue("@KTitel", If(mZREPORT4.KTitel, ""))
            .AddWithValue("@KVorname", If(mZREPORT4.KVorname, ""))
            .AddWithValue("@KNachname", If(mZREPORT4.KNachname, ""))
            .AddWithValue("@KStrasse", If(mZREPORT4.KStrasse, ""))
            .AddWithValue("@KOrt", If(mZREPORT4.KOrt, ""))
            .AddWithValue("@KEmail", If(mZREPORT4.KEmail, ""))
            .AddWithValue("@KTelefon", If(mZREPORT4.KTelefon, ""))
            .AddWithValue("@Adressherkunft", If(mZREPORT4.Adressherkunft, ""))
            .AddWithValue("@Bindung", If(mZREPORT4.Bindung, ""))
            .AddWithValue("@Steuerprozent", StrFld(mZREPORT4.Steuerprozent))
            ' KVKdatum is already a String, so it only gets the Nothing-to-empty replacement, with
            ' no date formatting.
            .AddWithValue("@KVKdatum", If(mZREPORT4.KVKdatum, ""))
            .AddWithValue("@KVKnfl", StrFld(mZREPORT4.KVKnfl))
            .AddWithValue("@KVKbruttoPlan", StrFld(mZREPORT4.KVKbruttoPlan))
            .AddWithValue("@KVKbruttoIst", StrFld(mZREPORT4.KVKbruttoIst))
            ' BGus is the only parameter passed without conversion to text. It carries the Integer
            ' the property returns, either 0 or -1.
            .AddWithValue("@BGus", mZREPORT4.BGus)
        End With
        ' A False result from OleCommand ends the function with the default False and no message
        ' here.
        If Not OleCommand(cmd, "ZREPORT4") Then Exit Function

        Insert_ZREPORT4 = True
        Exit Function

        Err_execute:
        ' DupKeyError looks only at the error description text to recognize a duplicate key. That
        ' case gets its own message saying a record with this key already exists.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, "Fehler in Insert ZREPORT4")
            Insert_ZREPORT4 = False
            Exit Function
        End If
        ' Every other failure, including errors raised while building the parameters, gets a
        ' generic message with number and description. The function returns False.
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, vbCritical, "Fehler in Insert ZREPORT4")
        Insert_ZREPORT4 = False
    End Function

    ''' <summary>
    ''' Key value that Delete_ZREPORT4 reads from the object it receives.
    ''' </summary>
    Public Property PJprojektnr As Long
        Get
            PJprojektnr = mPJprojektnr
        End Get
        Set(value As Long)
            mPJprojektnr = value
        End Set
    End Property

    Public Property PJname As String
        Get
            PJname = mPJname
        End Get
        Set(value As String)
            mPJname = value
        End Set
    End Property

    Public Property PJkurzzeichen As String
        Get
            PJkurzzeichen = mPJkurzzeichen
        End Get
        Set(value As String)
            mPJkurzzeichen = value
        End Set
    End Property

    ''' <summary>
    ''' Sent to the database as its decimal text by Insert_ZREPORT4.
    ''' </summary>
    Public Property KVKvertragsnr As Long
        Get
            KVKvertragsnr = mKVKvertragsnr
        End Get
        Set(value As Long)
            mKVKvertragsnr = value
        End Set
    End Property

    ''' <summary>
    ''' The setter narrows the Long into the Integer field. A value outside the Integer range raises
    ''' an overflow error at assignment.
    ''' </summary>
    Public Property AnzTops As Long
        Get
            AnzTops = mAnzTops
        End Get
        Set(value As Long)
            mAnzTops = value
        End Set
    End Property

    Public Property KVKsteuertyp As String
        Get
            KVKsteuertyp = mKVKsteuertyp
        End Get
        Set(value As String)
            mKVKsteuertyp = value
        End Set
    End Property

    Public Property KVKwbf As String
        Get
            KVKwbf = mKVKwbf
        End Get
        Set(value As String)
            mKVKwbf = value
        End Set
    End Property

    Public Property KVKbemerkungen As String
        Get
            KVKbemerkungen = mKVKbemerkungen
        End Get
        Set(value As String)
            mKVKbemerkungen = value
        End Set
    End Property

    Public Property KVKobjadresse As String
        Get
            KVKobjadresse = mKVKobjadresse
        End Get
        Set(value As String)
            mKVKobjadresse = value
        End Set
    End Property

    Public Property KVKgarantie As String
        Get
            KVKgarantie = mKVKgarantie
        End Get
        Set(value As String)
            mKVKgarantie = value
        End Set
    End Property


    Public Property KVKunterschrift As String
        Get
            KVKunterschrift = mKVKunterschrift
        End Get
        Set(value As String)
            mKVKunterschrift = value
        End Set
    End Property

    Public Property KVKuebergabe As String
        Get
            KVKuebergabe = mKVKuebergabe
        End Get
        Set(value As String)
            mKVKuebergabe = value
        End Set
    End Property


    ''' <summary>
    ''' Read by Insert_ZREPORT4 for the ADtelmail column, the tenth column.
    ''' </summary>
    Public Property ADtelmail As String
        Get
            ADtelmail = mADtelmail
        End Get
        Set(value As String)
            mADtelmail = value
        End Set
    End Property

    Public Property Tops As String
        Get
            Tops = mTops
        End Get
        Set(value As String)
            mTops = value
        End Set
    End Property

    Public Property TopGeschoss As String
        Get
            TopGeschoss = mTopGeschoss
        End Get
        Set(value As String)
            mTopGeschoss = value
        End Set
    End Property

    Public Property Kaeufer As String
        Get
            Kaeufer = mKaeufer
        End Get
        Set(value As String)
            mKaeufer = value
        End Set
    End Property

    Public Property Anschrift As String
        Get
            Anschrift = mAnschrift
        End Get
        Set(value As String)
            mAnschrift = value
        End Set
    End Property

    Public Property ADtelp As String
        Get
            ADtelp = mADtelp
        End Get
        Set(value As String)
            mADtelp = value
        End Set
    End Property

    Public Property ADtelf As String
        Get
            ADtelf = mADtelf
        End Get
        Set(value As String)
            mADtelf = value
        End Set
    End Property

    Public Property ADmobil1 As String
        Get
            ADmobil1 = mADmobil1
        End Get
        Set(value As String)
            mADmobil1 = value
        End Set
    End Property

    Public Property ADmobil2 As String
        Get
            ADmobil2 = mADmobil2
        End Get
        Set(value As String)
            mADmobil2 = value
        End Set
    End Property

    Public Property ADemail As String
        Get
            ADemail = mADemail
        End Get
        Set(value As String)
            mADemail = value
        End Set
    End Property

    Public Property TopTG As String
        Get
            TopTG = mTopTG
        End Get
        Set(value As String)
            mTopTG = value
        End Set
    End Property

    ''' <summary>
    ''' DateTime and VB's Date are the same type, so no conversion happens between property and
    ''' field.
    ''' </summary>
    Public Property KVdatU As DateTime
        Get
            KVdatU = mKVdatU
        End Get
        Set(value As DateTime)
            mKVdatU = value
        End Set
    End Property

    Public Property BGart As String
        Get
            BGart = mBGart
        End Get
        Set(value As String)
            mBGart = value
        End Set
    End Property

    Public Property BGbank As String
        Get
            BGbank = mBGbank
        End Get
        Set(value As String)
            mBGbank = value
        End Set
    End Property

    ''' <summary>
    ''' Sent through StrFld on insert, like the other Decimal properties.
    ''' </summary>
    Public Property BGbetrag As Decimal
        Get
            BGbetrag = mBGbetrag
        End Get
        Set(value As Decimal)
            mBGbetrag = value
        End Set
    End Property

    Public Property BGdatE As DateTime
        Get
            BGdatE = mBGdatE
        End Get
        Set(value As DateTime)
            mBGdatE = value
        End Set
    End Property

    Public Property BGdatA As DateTime
        Get
            BGdatA = mBGdatA
        End Get
        Set(value As DateTime)
            mBGdatA = value
        End Set
    End Property

    Public Property BGeinmal As Decimal
        Get
            BGeinmal = mBGeinmal
        End Get
        Set(value As Decimal)
            mBGeinmal = value
        End Set
    End Property

    ''' <summary>
    ''' Converts between Integer and the Boolean field. Setting 1 (or any nonzero value) stores
    ''' True, and reading it back gives -1. Setting 0 stores False and reads back 0.
    ''' </summary>
    Public Property BGus As Integer
        Get
            BGus = mBGus
        End Get
        Set(value As Integer)
            mBGus = value
        End Set
    End Property

    ''' <summary>
    ''' Bound as the 15th parameter, right after Tops.
    ''' </summary>
    Public Property TopsPar As String
        Get
            TopsPar = mTopsPar
        End Get
        Set(value As String)
            mTopsPar = value
        End Set
    End Property

    Public Property ADuid As String
        Get
            ADuid = mADuid
        End Get
        Set(value As String)
            mADuid = value
        End Set
    End Property


    Public Property Telefon As String
        Get
            Telefon = mTelefon
        End Get
        Set(value As String)
            mTelefon = value
        End Set
    End Property

    Public Property Email As String
        Get
            Email = mEmail
        End Get
        Set(value As String)
            mEmail = value
        End Set
    End Property

    Public Property Strasse As String
        Get
            Strasse = mStrasse
        End Get
        Set(value As String)
            mStrasse = value
        End Set
    End Property

    Public Property Plz As String
        Get
            Plz = mPlz
        End Get
        Set(value As String)
            mPlz = value
        End Set
    End Property

    Public Property Ort As String
        Get
            Ort = mOrt
        End Get
        Set(value As String)
            mOrt = value
        End Set
    End Property


    Public Property Vorname As String
        Get
            Vorname = mVorname
        End Get
        Set(value As String)
            mVorname = value
        End Set
    End Property

    Public Property Nachname As String
        Get
            Nachname = mNachname
        End Get
        Set(value As String)
            mNachname = value
        End Set
    End Property

    Public Property Anrede As String
        Get
            Anrede = mAnrede
        End Get
        Set(value As String)
            mAnrede = value
        End Set
    End Property

    Public Property Titel As String
        Get
            Titel = mTitel
        End Get
        Set(value As String)
            mTitel = value
        End Set
    End Property


    ''' <summary>
    ''' Bound as the 43rd parameter, ahead of TopsTG2 and TopsRest.
    ''' </summary>
    Public Property Baulos As String
        Get
            Baulos = mBaulos
        End Get
        Set(value As String)
            mBaulos = value
        End Set
    End Property

    Public Property TopsTG2 As String
        Get
            TopsTG2 = mTopsTG2
        End Get
        Set(value As String)
            mTopsTG2 = value
        End Set
    End Property

    Public Property TopsRest As String
        Get
            TopsRest = mTopsRest
        End Get
        Set(value As String)
            mTopsRest = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a String, so Insert_ZREPORT4 writes it unchanged (empty if Nothing).
    ''' </summary>
    Public Property Sort As String
        Get
            Sort = mSort
        End Get
        Set(value As String)
            mSort = value
        End Set
    End Property

    Public Property KAnrede As String
        Get
            KAnrede = mKAnrede
        End Get
        Set(value As String)
            mKAnrede = value
        End Set
    End Property

    Public Property KTitel As String
        Get
            KTitel = mKTitel
        End Get
        Set(value As String)
            mKTitel = value
        End Set
    End Property


    Public Property KVorname As String
        Get
            KVorname = mKVorname
        End Get
        Set(value As String)
            mKVorname = value
        End Set
    End Property


    Public Property KNachname As String
        Get
            KNachname = mKNachname
        End Get
        Set(value As String)
            mKNachname = value
        End Set
    End Property

    Public Property KStrasse As String
        Get
            KStrasse = mKStrasse
        End Get
        Set(value As String)
            mKStrasse = value
        End Set
    End Property

    Public Property KOrt As String
        Get
            KOrt = mKOrt
        End Get
        Set(value As String)
            mKOrt = value
        End Set
    End Property

    Public Property KEmail As String
        Get
            KEmail = mKEmail
        End Get
        Set(value As String)
            mKEmail = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by mKtelefon, whose spelling differs from the property name, and written to the
    ''' KTelefon column.
    ''' </summary>
    Public Property KTelefon As String
        Get
            KTelefon = mKtelefon
        End Get
        Set(value As String)
            mKtelefon = value
        End Set
    End Property

    Public Property Adressherkunft As String
        Get
            Adressherkunft = mAdressherkunft
        End Get
        Set(value As String)
            mAdressherkunft = value
        End Set
    End Property

    ''' <summary>
    ''' Bound as the 56th parameter, just before Steuerprozent.
    ''' </summary>
    Public Property Bindung As String
        Get
            Bindung = mBindung
        End Get
        Set(value As String)
            mBindung = value
        End Set
    End Property

    ''' <summary>
    ''' A Decimal written through StrFld into the Steuerprozent column, the 57th position.
    ''' </summary>
    Public Property Steuerprozent As Decimal
        Get
            Steuerprozent = mSteuerprozent
        End Get
        Set(value As Decimal)
            mSteuerprozent = value
        End Set
    End Property

    ''' <summary>
    ''' Inserted at position 18, between Kaeufer and Anschrift, even though the field is declared
    ''' much later.
    ''' </summary>
    Public Property ADsprache As String
        Get
            ADsprache = mADsprache
        End Get
        Set(value As String)
            mADsprache = value
        End Set
    End Property
    ''' <summary>
    ''' A Decimal formatted by StrFld and bound at position 59, after KVKdatum.
    ''' </summary>
    Public Property KVKnfl As Decimal
        Get
            KVKnfl = mKVKnfl
        End Get
        Set(value As Decimal)
            mKVKnfl = value
        End Set
    End Property
    ''' <summary>
    ''' A String, so it gets only the Nothing-to-empty replacement on insert.
    ''' </summary>
    Public Property KVKdatum As String
        Get
            KVKdatum = mKVKdatum
        End Get
        Set(value As String)
            mKVKdatum = value
        End Set
    End Property
    ''' <summary>
    ''' A Decimal formatted by StrFld and bound at position 60.
    ''' </summary>
    Public Property KVKbruttoPlan As Decimal
        Get
            KVKbruttoPlan = mKVKbruttoPlan
        End Get
        Set(value As Decimal)
            mKVKbruttoPlan = value
        End Set
    End Property
    ''' <summary>
    ''' Written through StrFld to the column spelled KVKbruttoIST, the 61st position, just before
    ''' BGus.
    ''' </summary>
    Public Property KVKbruttoIst As Decimal
        Get
            KVKbruttoIst = mKVKbruttoIst
        End Get
        Set(value As Decimal)
            mKVKbruttoIst = value
        End Set
    End Property
End Class
