' Maps one row of table KVERTRAG_BG, keyed by the pair KVBvertragsnr and KVBposnr, to an object
' and writes it back with hand-built SQL on the shared connection gCnn. Read_KVERTRAG_BG fills a
' new instance from the row plus joined contract, project and address data. Insert, Update,
' Update_doc and Delete take an instance and send its values through OleCommand. These methods
' work on the object passed in, not on the instance they are called on, so the two may differ.
' Each writer shows errors in a message box and then returns False, and Read returns Nothing when
' no joined row matches or an error is caught.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class KVERTRAG_BG

#Region "Attribute"

    ''' <summary>
    ''' Row columns of KVERTRAG_BG. KVBvertragsnr and KVBposnr together select the row in every
    ''' WHERE clause of this class, so both must be set before Update, Update_doc or Delete.
    ''' </summary>
    Private mKVBvertragsnr As Long
    Private mKVBposnr As Long
    Private mKVBgarantieart As String
    Private mKVBadnrbank As Long
    Private mKVBadnrbankP As Long
    Private mKVBbetrag As Decimal
    Private mKVBeinmalerlag As Decimal
    Private mKVBdatausgestellt As Date
    Private mKVBdatablauf As Date
    Private mKVBdatrueckgabe As Date
    Private mKVBstoreid As Long
    Private mKVBnummer As String
    Private mKVBbemerkung As String
    Private mKVBloek As String
    Private mKVBaeda As Date
    Private mKVBaeuser As String
    Private mKVBerda As Date
    Private mKVBeruser As String

    ''' <summary>
    ''' Values filled only by Read_KVERTRAG_BG from joined tables; no write method stores them.
    ''' </summary>
    Private m_ADsube As String
    Private m_ADsubeB As String
    Private m_PJprojektnr As Long
    Private m_PJname As String
    Private m_PJkurzzeichen As String

    ''' <summary>
    ''' _KVKtop1 gets the first |-separated segment of the contract's KVKtops in Read_KVERTRAG_BG.
    ''' </summary>
    Private m_KVKtop1 As String
    Private m_KVKtops As String

#End Region

#Region "Funktionen"

    ''' <summary>
    ''' Deletes the row with the key of the passed record. The parameter has no declared type, so
    ''' its members are resolved at run time and any object exposing KVBvertragsnr and KVBposnr is
    ''' accepted. Returns False when OleCommand reports failure or an error is caught.
    ''' </summary>
    Public Function Delete_KVERTRAG_BG(ByVal mKVERTRAG_BG) As Boolean
        On Error GoTo Err_

        Dim mcmd As OleDb.OleDbCommand
        Dim mSQL As String

        ' Key values are Longs concatenated unquoted, so the WHERE clause holds only digits and an
        ' optional minus sign.
        mSQL = "DELETE FROM KVERTRAG_BG" & " WHERE KVBvertragsnr = " & mKVERTRAG_BG.KVBvertragsnr & " AND KVBposnr = " & mKVERTRAG_BG.KVBposnr
        mcmd = New OleDb.OleDbCommand(mSQL, gCnn)
        If Not OleCommand(mcmd, "KVERTRAG_BG") Then Return False
        Return True
Exit_:
        Exit Function
Err_:
        ' After the message, Resume Exit_ leaves the function without setting a return value, so
        ' the caller receives False.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_KVERTRAG_BG")
        Resume Exit_
    End Function

    ''' <summary>
    ''' Rewrites every stored column of the row identified by the record's key. KVBaeda and
    ''' KVBaeuser are replaced by the current time and gWinUser, while KVBerda and KVBeruser are
    ''' written back from the record, so a record obtained from Read_KVERTRAG_BG keeps its creation
    ''' data.
    ''' </summary>
    Public Function Update_KVERTRAG_BG(ByVal mKVERTRAG_BG As KVERTRAG_BG) As Boolean
        On Error GoTo Err_

        Dim mcmd As OleDb.OleDbCommand
        Dim mSQL As String

        ' Normalizes the deletion flag: only "*" survives; anything else, including Nothing or
        ' "x", is stored as a single space.
        If mKVERTRAG_BG.KVBloek <> "*" Then mKVERTRAG_BG.KVBloek = " "

        ' Free-text fields go through ? placeholders, while numbers and dates are concatenated
        ' between gAZ delimiters. The & operator turns dates into text in the current culture's
        ' format, and decimals pass through StrFld. The key columns are set to the same values the
        ' WHERE clause matches, so this method cannot change a row's key.
        mSQL = "UPDATE KVERTRAG_BG set KVBvertragsnr = " & gAZ & mKVERTRAG_BG.KVBvertragsnr & gAZ _
            & ", KVBposnr = " & gAZ & mKVERTRAG_BG.KVBposnr & gAZ _
            & ", KVBgarantieart = ?" _
            & ", KVBadnrbank = " & gAZ & mKVERTRAG_BG.KVBadnrbank & gAZ _
            & ", KVBadnrbankP = " & gAZ & mKVERTRAG_BG.KVBadnrbankP & gAZ _
            & ", KVBbetrag = " & gAZ & StrFld(mKVERTRAG_BG.KVBbetrag) & gAZ _
            & ", KVBeinmalerlag = " & gAZ & StrFld(mKVERTRAG_BG.KVBeinmalerlag) & gAZ _
            & ", KVBdatausgestellt = " & gAZ & mKVERTRAG_BG.KVBdatausgestellt & gAZ _
            & ", KVBdatablauf = " & gAZ & mKVERTRAG_BG.KVBdatablauf & gAZ _
            & ", KVBdatrueckgabe = " & gAZ & mKVERTRAG_BG.KVBdatrueckgabe & gAZ _
            & ", KVBstoreid = " & gAZ & mKVERTRAG_BG.KVBstoreid & gAZ _
            & ", KVBnummer = ?" _
            & ", KVBbemerkung = ?" _
            & ", KVBloek = " & gAZ & mKVERTRAG_BG.KVBloek & gAZ _
            & ", KVBaeda = " & gAZ & Now() & gAZ _
            & ", KVBaeuser = " & gAZ & gWinUser & gAZ _
            & ", KVBerda = " & gAZ & mKVERTRAG_BG.KVBerda & gAZ _
            & ", KVBeruser = ?" _
            & "  WHERE KVBvertragsnr = " & mKVERTRAG_BG.KVBvertragsnr & " AND KVBposnr = " & mKVERTRAG_BG.KVBposnr
        mcmd = New OleDb.OleDbCommand(mSQL, gCnn)
        ' OleDb binds ? placeholders by position, not by name, so these four calls must stay in
        ' the order garantieart, nummer, bemerkung, eruser that the SQL text uses. If(x, "") sends
        ' an empty string in place of Nothing.
        mcmd.Parameters.AddWithValue("@KVBgarantieart", If(mKVERTRAG_BG.KVBgarantieart, ""))
        mcmd.Parameters.AddWithValue("@KVBnummer", If(mKVERTRAG_BG.KVBnummer, ""))
        mcmd.Parameters.AddWithValue("@KVBbemerkung", If(mKVERTRAG_BG.KVBbemerkung, ""))
        mcmd.Parameters.AddWithValue("@KVBeruser", If(mKVERTRAG_BG.KVBeruser, ""))
        If Not OleCommand(mcmd, "KVERTRAG_BG") Then Return False
        Return True
Exit_:
        Exit Function
Err_:
        ' Same error path as Delete: message, then False.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update KVERTRAG_BG")

        Resume Exit_
    End Function
    ''' <summary>
    ''' Updates only KVBstoreid of the keyed row, leaving KVBaeda, KVBaeuser and every other column
    ''' as they are.
    ''' </summary>
    Public Function Update_KVERTRAG_BG_doc(ByVal mKVERTRAG_BG As KVERTRAG_BG) As Boolean
        On Error GoTo Err_

        Dim mcmd As OleDb.OleDbCommand
        Dim mSQL As String

        mSQL = "UPDATE KVERTRAG_BG set KVBstoreid = " & gAZ & mKVERTRAG_BG.KVBstoreid & gAZ _
            & "  WHERE KVBvertragsnr = " & mKVERTRAG_BG.KVBvertragsnr & " AND KVBposnr = " & mKVERTRAG_BG.KVBposnr
        mcmd = New OleDb.OleDbCommand(mSQL, gCnn)
        If Not OleCommand(mcmd, "KVERTRAG_BG") Then Return False
        Return True
Exit_:
        Exit Function
Err_:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update KVERTRAG_BG_doc")

        Resume Exit_
    End Function
    ''' <summary>
    ''' Adds a new row from the record. Both the change and creation stamps are set to Now() and
    ''' gWinUser, so any KVBaeda, KVBerda, KVBaeuser or KVBeruser values in the record are ignored.
    ''' </summary>
    Public Function Insert_KVERTRAG_BG(ByVal nKVERTRAG_BG As KVERTRAG_BG) As Boolean
        On Error GoTo Err_

        Dim mcmd As OleDb.OleDbCommand
        Dim mSQL As String

        ' Same deletion-flag rule as Update: the stored value is "*" or a single space.
        If nKVERTRAG_BG.KVBloek <> "*" Then nKVERTRAG_BG.KVBloek = " "

        ' Only three placeholders here, because the creator fields are filled from gWinUser rather
        ' than from a parameter. The column list and the VALUES list must stay in the same order.
        mSQL = "INSERT INTO KVERTRAG_BG (KVBvertragsnr, KVBposnr, KVBgarantieart,KVBadnrbank, KVBadnrbankP, KVBbetrag, KVBeinmalerlag, KVBdatausgestellt, KVBdatablauf, KVBdatrueckgabe, KVBstoreid, KVBnummer, KVBbemerkung, KVBloek, KVBaeda, KVBaeuser, KVBerda, KVBeruser) VALUES (" _
            & gAZ & nKVERTRAG_BG.KVBvertragsnr & gAZ & ", " _
            & gAZ & nKVERTRAG_BG.KVBposnr & gAZ & ", " _
            & "?, " _
            & gAZ & nKVERTRAG_BG.KVBadnrbank & gAZ & ", " _
            & gAZ & nKVERTRAG_BG.KVBadnrbankP & gAZ & ", " _
            & gAZ & StrFld(nKVERTRAG_BG.KVBbetrag) & gAZ & ", " _
            & gAZ & StrFld(nKVERTRAG_BG.KVBeinmalerlag) & gAZ & ", " _
            & gAZ & nKVERTRAG_BG.KVBdatausgestellt & gAZ & ", " _
            & gAZ & nKVERTRAG_BG.KVBdatablauf & gAZ & ", " _
            & gAZ & nKVERTRAG_BG.KVBdatrueckgabe & gAZ & ", " _
            & gAZ & nKVERTRAG_BG.KVBstoreid & gAZ & ", " _
            & "?, " _
            & "?, " _
            & gAZ & nKVERTRAG_BG.KVBloek & gAZ & ", " _
            & gAZ & Now() & gAZ & ", " _
            & gAZ & gWinUser & gAZ & ", " _
            & gAZ & Now() & gAZ & ", " _
            & gAZ & gWinUser & gAZ & ")"
        mcmd = New OleDb.OleDbCommand(mSQL, gCnn)
        ' Positional binding again: garantieart, nummer and bemerkung must follow the order of the
        ' three ? marks.
        mcmd.Parameters.AddWithValue("@KVBgarantieart", If(nKVERTRAG_BG.KVBgarantieart, ""))
        mcmd.Parameters.AddWithValue("@KVBnummer", If(nKVERTRAG_BG.KVBnummer, ""))
        mcmd.Parameters.AddWithValue("@KVBbemerkung", If(nKVERTRAG_BG.KVBbemerkung, ""))
        If Not OleCommand(mcmd, "KVERTRAG_BG") Then Return False
        Return True
Exit_:
        Exit Function
Err_:
        ' DupKeyError inspects the provider's error text. When it returns True, the user sees a
        ' record-with-this-key-exists message instead of the raw error. Either way the function
        ' returns False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert KVERTRAG_BG")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert KVERTRAG_BG")
        End If
        Resume Exit_
    End Function

    ''' <summary>
    ''' Loads one record by key and returns a new instance, or Nothing when no row matches or an
    ''' error is caught.
    ''' </summary>
    Public Function Read_KVERTRAG_BG(ByVal nKVBvertragsnr As Long, ByVal nKVBposnr As Long) As KVERTRAG_BG
        Dim mcmd As OleDb.OleDbCommand
        Dim mTable As OleDb.OleDbDataReader
        Dim mSQL As String

        Dim mKVERTRAG_BG As New KVERTRAG_BG
        Dim mAkt As String
        Dim mAkts() As String

        On Error GoTo Err_

        ' The inner joins to KVERTRAG and PROJEKT mean a row whose contract or project row is
        ' absent is not returned, which gives Nothing even though the KVERTRAG_BG row exists. The
        ' three left joins alias ADRESSE so the two contract addresses and the bank address come
        ' back as AD1sube, AD2sube and AD3sube. gSQLlimit is placed right after SELECT.
        mSQL = "SELECT " & gSQLlimit & " KVERTRAG_BG.*, " _
                        & " KVERTRAG.KVKtops, " _
                        & " PROJEKT.PJprojektnr, PROJEKT.PJname, PROJEKT.PJkurzzeichen, " _
                        & " ADRESSE1.ADsube as AD1sube, ADRESSE2.ADsube as AD2sube, ADRESSE3.ADsube as AD3sube " _
                        & " FROM (((( KVERTRAG_BG INNER JOIN KVERTRAG ON KVERTRAG_BG.KVBvertragsnr = KVERTRAG.KVKvertragsnr) " _
                        & " INNER JOIN PROJEKT on KVERTRAG.KVKprojektnr = PROJEKT.PJprojektnr) " _
                        & " LEFT JOIN ADRESSE AS ADRESSE1 on KVERTRAG.KVKadnr = ADRESSE1.ADadnr) " _
                        & " LEFT JOIN ADRESSE AS ADRESSE2 on KVERTRAG.KVKadnr2 = ADRESSE2.ADadnr) " _
                        & " LEFT JOIN ADRESSE AS ADRESSE3 on KVERTRAG_BG.KVBadnrbank = ADRESSE3.ADadnr " _
                        & " WHERE KVBvertragsnr = " & nKVBvertragsnr & " AND KVBposnr = " & nKVBposnr

        mcmd = New OleDb.OleDbCommand(mSQL, gCnn)
        mTable = mcmd.ExecuteReader
        ' Moves to the first row; HasRows then decides between filling the instance and returning
        ' Nothing. Any further rows are not read.
        mTable.Read()
        If mTable.HasRows Then
            ' Each column passes through CheckDBNull with its target type before the C*
            ' conversion.
            mKVERTRAG_BG.KVBvertragsnr = CLng(CheckDBNull(mTable("KVBvertragsnr"), enumObjectType.TYP_Long))
            mKVERTRAG_BG.KVBposnr = CLng(CheckDBNull(mTable("KVBposnr"), enumObjectType.TYP_Long))
            mKVERTRAG_BG.KVBgarantieart = CStr(CheckDBNull(mTable("KVBgarantieart"), enumObjectType.TYP_String))
            mKVERTRAG_BG.KVBadnrbank = CLng(CheckDBNull(mTable("KVBadnrbank"), enumObjectType.TYP_Long))
            mKVERTRAG_BG.KVBadnrbankP = CLng(CheckDBNull(mTable("KVBadnrbankP"), enumObjectType.TYP_Long))
            mKVERTRAG_BG.KVBbetrag = CDec(CheckDBNull(mTable("KVBbetrag"), enumObjectType.TYP_Dezimal))
            mKVERTRAG_BG.KVBeinmalerlag = CDec(CheckDBNull(mTable("KVBeinmalerlag"), enumObjectType.TYP_Dezimal))
            mKVERTRAG_BG.KVBdatausgestellt = CDate(CheckDBNull(mTable("KVBdatausgestellt"), enumObjectType.TYP_Date))
            mKVERTRAG_BG.KVBdatablauf = CDate(CheckDBNull(mTable("KVBdatablauf"), enumObjectType.TYP_Date))
            mKVERTRAG_BG.KVBdatrueckgabe = CDate(CheckDBNull(mTable("KVBdatrueckgabe"), enumObjectType.TYP_Date))
            mKVERTRAG_BG.KVBstoreid = CLng(CheckDBNull(mTable("KVBstoreid"), enumObjectType.TYP_Long))
            mKVERTRAG_BG.KVBnummer = CStr(CheckDBNull(mTable("KVBnummer"), enumObjectType.TYP_String))
            mKVERTRAG_BG.KVBbemerkung = CStr(CheckDBNull(mTable("KVBbemerkung"), enumObjectType.TYP_String))
            mKVERTRAG_BG.KVBloek = CStr(CheckDBNull(mTable("KVBloek"), enumObjectType.TYP_String))
            mKVERTRAG_BG.KVBaeda = CDate(CheckDBNull(mTable("KVBaeda"), enumObjectType.TYP_Date))
            mKVERTRAG_BG.KVBaeuser = CStr(CheckDBNull(mTable("KVBaeuser"), enumObjectType.TYP_String))
            mKVERTRAG_BG.KVBerda = CDate(CheckDBNull(mTable("KVBerda"), enumObjectType.TYP_Date))
            mKVERTRAG_BG.KVBeruser = CStr(CheckDBNull(mTable("KVBeruser"), enumObjectType.TYP_String))
            mKVERTRAG_BG._ADsube = CStr(CheckDBNull(mTable("AD1sube"), enumObjectType.TYP_String))
            ' _ADsube combines both contract addresses on two lines; for example, "A" and "B" give
            ' "A" & vbNewLine & "B".
            mKVERTRAG_BG._ADsube = mKVERTRAG_BG._ADsube & vbNewLine & CStr(CheckDBNull(mTable("AD2sube"), enumObjectType.TYP_String))
            ' _ADsubeB holds the bank address matched by KVBadnrbank.
            mKVERTRAG_BG._ADsubeB = CStr(CheckDBNull(mTable("AD3sube"), enumObjectType.TYP_String))

            mKVERTRAG_BG._PJprojektnr = CLng(CheckDBNull(mTable("PJprojektnr"), enumObjectType.TYP_Long))
            mKVERTRAG_BG._PJname = CStr(CheckDBNull(mTable("PJname"), enumObjectType.TYP_String))
            mKVERTRAG_BG._PJkurzzeichen = CStr(CheckDBNull(mTable("PJkurzzeichen"), enumObjectType.TYP_String))      '' PJ kurzzeichen

            ' KVKtops is split on "|" and the first segment is kept: "A|B|C" gives "A", a value
            ' without "|" gives the whole text, and an empty value gives "".
            mAkt = CheckDBNull(mTable("KVKtops"), enumObjectType.TYP_String).tostring()
            mAkts = mAkt.Split("|"c)
            If mAkts.Length = 0 Then
                mKVERTRAG_BG._KVKtop1 = CStr(CheckDBNull(mTable("KVKtops"), enumObjectType.TYP_String))
            Else
                mKVERTRAG_BG._KVKtop1 = mAkts(0)

            End If
        Else
            mKVERTRAG_BG = Nothing
        End If

        ' Closing the reader frees gCnn for the next command.
        mTable.Close()

        Return mKVERTRAG_BG

Exit_:
        Exit Function
Err_:
        ' After the message the function ends without Resume and returns Nothing.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_KVERTRAG_BG")

    End Function

    ''' <summary>
    ''' Replaces every double quote with a single quote in the six string fields and returns the
    ''' same object it changed. Example: a KVBbemerkung of Say "hi" becomes Say 'hi'.
    ''' </summary>
    Private Function Replace_Az(ByVal mKVERTRAG_BG As KVERTRAG_BG) As KVERTRAG_BG
        mKVERTRAG_BG.KVBgarantieart = Replace(mKVERTRAG_BG.KVBgarantieart, Chr(34), Chr(39))
        mKVERTRAG_BG.KVBnummer = Replace(mKVERTRAG_BG.KVBnummer, Chr(34), Chr(39))
        mKVERTRAG_BG.KVBbemerkung = Replace(mKVERTRAG_BG.KVBbemerkung, Chr(34), Chr(39))
        mKVERTRAG_BG.KVBloek = Replace(mKVERTRAG_BG.KVBloek, Chr(34), Chr(39))
        mKVERTRAG_BG.KVBaeuser = Replace(mKVERTRAG_BG.KVBaeuser, Chr(34), Chr(39))
        mKVERTRAG_BG.KVBeruser = Replace(mKVERTRAG_BG.KVBeruser, Chr(34), Chr(39))
        Return mKVERTRAG_BG
    End Function

#End Region

#Region "Properties"

    Public Property KVBvertragsnr() As Long
        Get
            KVBvertragsnr = mKVBvertragsnr
        End Get
        Set(ByVal Value As Long)
            mKVBvertragsnr = Value
        End Set
    End Property

    Public Property KVBposnr() As Long
        Get
            KVBposnr = mKVBposnr
        End Get
        Set(ByVal Value As Long)
            mKVBposnr = Value
        End Set
    End Property

    Public Property KVBgarantieart() As String
        Get
            KVBgarantieart = mKVBgarantieart
        End Get
        Set(ByVal Value As String)
            mKVBgarantieart = Value
        End Set
    End Property

    Public Property KVBadnrbank() As Long
        Get
            KVBadnrbank = mKVBadnrbank
        End Get
        Set(ByVal Value As Long)
            mKVBadnrbank = Value
        End Set
    End Property

    Public Property KVBadnrbankP() As Long
        Get
            KVBadnrbankP = mKVBadnrbankP
        End Get
        Set(ByVal Value As Long)
            mKVBadnrbankP = Value
        End Set
    End Property

    Public Property KVBbetrag() As Decimal
        Get
            KVBbetrag = mKVBbetrag
        End Get
        Set(ByVal Value As Decimal)
            mKVBbetrag = Value
        End Set
    End Property

    Public Property KVBeinmalerlag() As Decimal
        Get
            KVBeinmalerlag = mKVBeinmalerlag
        End Get
        Set(ByVal Value As Decimal)
            mKVBeinmalerlag = Value
        End Set
    End Property

    Public Property KVBdatausgestellt() As Date
        Get
            KVBdatausgestellt = mKVBdatausgestellt
        End Get
        Set(ByVal Value As Date)
            mKVBdatausgestellt = Value
        End Set
    End Property

    Public Property KVBdatablauf() As Date
        Get
            KVBdatablauf = mKVBdatablauf
        End Get
        Set(ByVal Value As Date)
            mKVBdatablauf = Value
        End Set
    End Property

    Public Property KVBdatrueckgabe() As Date
        Get
            KVBdatrueckgabe = mKVBdatrueckgabe
        End Get
        Set(ByVal Value As Date)
            mKVBdatrueckgabe = Value
        End Set
    End Property

    Public Property KVBstoreid() As Long
        Get
            KVBstoreid = mKVBstoreid
        End Get
        Set(ByVal Value As Long)
            mKVBstoreid = Value
        End Set
    End Property

    Public Property KVBnummer() As String
        Get
            KVBnummer = mKVBnummer
        End Get
        Set(ByVal Value As String)
            mKVBnummer = Value
        End Set
    End Property

    Public Property KVBbemerkung() As String
        Get
            KVBbemerkung = mKVBbemerkung
        End Get
        Set(ByVal Value As String)
            mKVBbemerkung = Value
        End Set
    End Property

    ''' <summary>
    ''' Deletion flag column; the write methods store it as "*" or a single space.
    ''' </summary>
    Public Property KVBloek() As String
        Get
            KVBloek = mKVBloek
        End Get
        Set(ByVal Value As String)
            mKVBloek = Value
        End Set
    End Property

    Public Property KVBaeda() As Date
        Get
            KVBaeda = mKVBaeda
        End Get
        Set(ByVal Value As Date)
            mKVBaeda = Value
        End Set
    End Property

    Public Property KVBaeuser() As String
        Get
            KVBaeuser = mKVBaeuser
        End Get
        Set(ByVal Value As String)
            mKVBaeuser = Value
        End Set
    End Property

    Public Property KVBerda() As Date
        Get
            KVBerda = mKVBerda
        End Get
        Set(ByVal Value As Date)
            mKVBerda = Value
        End Set
    End Property

    Public Property KVBeruser() As String
        Get
            KVBeruser = mKVBeruser
        End Get
        Set(ByVal Value As String)
            mKVBeruser = Value
        End Set
    End Property

    ''' <summary>
    ''' Display text of the contract's two addresses, joined by a line break in Read_KVERTRAG_BG.
    ''' </summary>
    Public Property _ADsube() As String
        Get
            _ADsube = m_ADsube
        End Get
        Set(ByVal Value As String)
            m_ADsube = Value
        End Set
    End Property

    Public Property _ADsubeB() As String
        Get
            _ADsubeB = m_ADsubeB
        End Get
        Set(ByVal Value As String)
            m_ADsubeB = Value
        End Set
    End Property
    Public Property _PJprojektnr() As Long
        Get
            _PJprojektnr = m_PJprojektnr
        End Get
        Set(ByVal Value As Long)
            m_PJprojektnr = Value
        End Set
    End Property
    Public Property _PJname() As String
        Get
            _PJname = m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property
    Public Property _PJkurzzeichen() As String
        Get
            _PJkurzzeichen = m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property
    ''' <summary>
    ''' First |-separated segment of KVKtops, set by Read_KVERTRAG_BG.
    ''' </summary>
    Public Property _KVKtop1() As String
        Get
            _KVKtop1 = m_KVKtop1
        End Get
        Set(ByVal value As String)
            m_KVKtop1 = value
        End Set
    End Property
    ''' <summary>
    ''' No method of this class sets it; it holds whatever the caller assigns.
    ''' </summary>
    Public Property _KVKtops() As String
        Get
            _KVKtops = m_KVKtops
        End Get
        Set(ByVal value As String)
            m_KVKtops = value
        End Set
    End Property

#End Region

End Class
