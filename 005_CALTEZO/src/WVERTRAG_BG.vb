' Maps one row of the WVERTRAG_BG table, keyed by the pair WVBwvnr and WVBposnr, to an object of
' this class, and reads, inserts, updates and deletes such rows through the shared connection
' gCnn. Each write method builds its SQL text and runs it through OleCommand. It returns True only
' when OleCommand succeeds; on a runtime error it shows a message box and returns False. Insert
' and Update first normalise WVBloek and pass the object through Replace_Az. They then bind the
' free-text columns as positional parameters, while numbers and dates are embedded in the SQL text
' between gAZ. Read joins the parent WVERTRAG row and its ADRESSE row, and copies only ADsube from
' the joined columns.
Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports System.data.OleDb

''' <summary>
''' The record a method works on is passed in as an argument rather than taken from the instance
''' itself, so any instance, even an empty one, can run these methods.
''' </summary>
Public Class WVERTRAG_BG

    'Local variable(s) to hold property value(s)
    Private mWVBwvnr As Long  'lokale Kopie
    Private mWVBposnr As Long  'lokale Kopie
    Private mWVBgarantieart As String  'lokale Kopie
    Private mWVBadnrbank As Long  'lokale Kopie
    Private mWVBadnrbankP As Long  'lokale Kopie
    ''' <summary>
    ''' Unlike the other numeric fields, the amount is passed through StrFld before Insert and
    ''' Update embed it in their SQL text.
    ''' </summary>
    Private mWVBbetrag As Decimal  'lokale Kopie
    Private mWVBdatausgestellt As Date  'lokale Kopie
    Private mWVBdatablauf As Date  'lokale Kopie
    Private mWVBdatrueckgabe As Date  'lokale Kopie
    Private mWVBstoreid As Long  'lokale Kopie
    Private mWVBnummer As String  'lokale Kopie
    Private mWVBbemerkung As String  'lokale Kopie
    Private mWVBloek As String  'lokale Kopie
    Private mWVBaeda As Date  'lokale Kopie
    Private mWVBaeuser As String  'lokale Kopie
    Private mWVBerda As Date  'lokale Kopie
    Private mWVBeruser As String  'lokale Kopie
    ''' <summary>
    ''' These underscore-prefixed fields hold columns of other tables; no SQL in this class writes
    ''' them, and Read sets only m_ADsube.
    ''' </summary>
    Private m_ADsube As String  'lokale Kopie
    Private m_ADsubeB As String  'lokale Kopie
    Private m_PJprojektnr As Long  'lokale Kopie
    Private m_PJname As String  'lokale Kopie
    Private m_PJkurzzeichen As String  'lokale Kopie
    Private m_PJgarantie As Date  'lokale Kopie
    Private m_GEWgewerk As String  'lokale Kopie
    Private m_GEWbezeichnung As String  'lokale Kopie
    Private m_PJbereich As String  'lokale Kopie
    Private m_PJsacb As String  'lokale Kopie
    ''' <summary>
    ''' Read and Update carry this value, but the Insert column list leaves it out, so a new row
    ''' gets whatever the database supplies for that column.
    ''' </summary>
    Private mWVBmaildat As Date  'lokale Kopie


    ''' <summary>
    ''' Deletes the row that matches the WVBwvnr and WVBposnr of the passed record. Both keys are
    ''' concatenated as numbers into the WHERE clause. It returns False when OleCommand reports
    ''' failure or an error is raised (after a message box), and True otherwise.
    ''' </summary>
    Public Function Delete_WVERTRAG_BG(ByVal mWVERTRAG_BG) As Boolean
        On Error GoTo errSub
        'Diese Funktion löscht 1 Datensatz in DB
        Dim nSQLtext As String
        Dim mDBcmd As New OleDbCommand

        nSQLtext = "DELETE FROM WVERTRAG_BG WHERE WVBwvnr = " & mWVERTRAG_BG.WVBwvnr & _
                        " AND WVBposnr = " & mWVERTRAG_BG.WVBposnr

        mDBcmd = New OleDbCommand(nSQLtext, gCnn)
        ' When OleCommand returns False, exiting here leaves the function value at its default of
        ' False.
        If OleCommand(mDBcmd, "WVERTRAG_BG") = False Then
            Exit Function
        End If

        Delete_WVERTRAG_BG = True
        Exit Function

errSub:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_WVERTRAG_BG")
    End Function

    ''' <summary>
    ''' Overwrites every stored column of the row with the record's values, including the key
    ''' columns, which are matched by the same values in the WHERE clause. WVBaeda and WVBaeuser are
    ''' stamped with Now and gWinUser. WVBerda and WVBeruser are written back from the record, so
    ''' the creation stamp stays as it was read.
    ''' </summary>
    Public Function Update_WVERTRAG_BG(ByVal mWVERTRAG_BG As WVERTRAG_BG) As Boolean
        On Error GoTo errSub
        Dim nSQLtext As String
        Dim mDBcmd As New OleDbCommand

        ' Any value other than "*" becomes a single space, so this method writes only "*" or " "
        ' to the column; for example "x", "" and Nothing all become " ".
        If mWVERTRAG_BG.WVBloek <> "*" Then
            mWVERTRAG_BG.WVBloek = " "
        End If

        ' Replace_Az changes the passed object in place; its return value is not used here.
        Replace_Az(mWVERTRAG_BG)

        ' The six ? placeholders are positional. OleDb ignores the parameter names given below and
        ' binds values strictly in the order they are added, so the AddWithValue calls must follow
        ' the order of the ? marks in this text.
        nSQLtext = "UPDATE WVERTRAG_BG set " & _
                "WVBwvnr = " & gAZ & mWVERTRAG_BG.WVBwvnr & gAZ & ", " & _
                "WVBposnr = " & gAZ & mWVERTRAG_BG.WVBposnr & gAZ & ", " & _
                "WVBgarantieart = ?, " & _
                "WVBadnrbank = " & gAZ & mWVERTRAG_BG.WVBadnrbank & gAZ & ", " & _
                "WVBadnrbankP = " & gAZ & mWVERTRAG_BG.WVBadnrbankP & gAZ & ", " & _
                "WVBbetrag = " & gAZ & StrFld(mWVERTRAG_BG.WVBbetrag) & gAZ & ", " & _
                "WVBdatausgestellt = " & gAZ & mWVERTRAG_BG.WVBdatausgestellt & gAZ & ", " & _
                "WVBdatablauf = " & gAZ & mWVERTRAG_BG.WVBdatablauf & gAZ & ", " & _
                "WVBdatrueckgabe = " & gAZ & mWVERTRAG_BG.WVBdatrueckgabe & gAZ & ", " & _
                "WVBstoreid = " & gAZ & mWVERTRAG_BG.WVBstoreid & gAZ & ", " & _
                "WVBnummer = ?, " & _
                "WVBbemerkung = ?, " & _
                "WVBmaildat = " & gAZ & mWVERTRAG_BG.WVBmaildat & gAZ & ", " & _
                "WVBloek = ?, " & _
                "WVBaeda = " & gAZ & Now & gAZ & ", " & _
                "WVBaeuser = ?, " & _
                "WVBerda = " & gAZ & mWVERTRAG_BG.WVBerda & gAZ & ", " & _
                "WVBeruser = ?  " & _
                "WHERE WVBwvnr = " & mWVERTRAG_BG.WVBwvnr & " AND WVBposnr = " & mWVERTRAG_BG.WVBposnr

        mDBcmd = New OleDbCommand(nSQLtext, gCnn)
        ' If(x, "") sends an empty string instead of Nothing for any text field that is unset.
        mDBcmd.Parameters.AddWithValue("@WVBgarantieart", If(mWVERTRAG_BG.WVBgarantieart, ""))
        mDBcmd.Parameters.AddWithValue("@WVBnummer", If(mWVERTRAG_BG.WVBnummer, ""))
        mDBcmd.Parameters.AddWithValue("@WVBbemerkung", If(mWVERTRAG_BG.WVBbemerkung, ""))
        mDBcmd.Parameters.AddWithValue("@WVBloek", If(mWVERTRAG_BG.WVBloek, ""))
        ' The change user comes from gWinUser, not from the record's own WVBaeuser.
        mDBcmd.Parameters.AddWithValue("@WVBaeuser", If(gWinUser, ""))
        mDBcmd.Parameters.AddWithValue("@WVBeruser", If(mWVERTRAG_BG.WVBeruser, ""))
        If OleCommand(mDBcmd, "WVERTRAG_BG") = False Then

            Exit Function
        End If

        Update_WVERTRAG_BG = True
        Exit Function

errSub:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update WVERTRAG_BG")
    End Function

    ''' <summary>
    ''' Writes only WVBstoreid for the keyed row and leaves every other column, including the change
    ''' stamps, untouched; the result and error handling follow the same pattern as the full update.
    ''' </summary>
    Public Function Update_WVERTRAG_BG_doc(ByVal mWVERTRAG_BG As WVERTRAG_BG) As Boolean
        On Error GoTo errSub
        Dim nSQLtext As String
        Dim mDBcmd As New OleDbCommand

        nSQLtext = "UPDATE WVERTRAG_BG set " & _
                "WVBstoreid = " & gAZ & mWVERTRAG_BG.WVBstoreid & gAZ & "  " & _
                "WHERE WVBwvnr = " & mWVERTRAG_BG.WVBwvnr & " AND WVBposnr = " & mWVERTRAG_BG.WVBposnr

        mDBcmd = New OleDbCommand(nSQLtext, gCnn)
        If OleCommand(mDBcmd, "WVERTRAG_BG") = False Then

            Exit Function
        End If

        Update_WVERTRAG_BG_doc = True
        Exit Function

errSub:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update WVERTRAG_BG_doc")
    End Function

    ''' <summary>
    ''' Inserts the record as a new row. Both the creation and the change stamps are set to Now, and
    ''' both user columns to gWinUser, so the record's own WVBaeda, WVBerda, WVBaeuser and WVBeruser
    ''' values are not used.
    ''' </summary>
    Public Function Insert_WVERTRAG_BG(ByVal mWVERTRAG_BG As WVERTRAG_BG) As Boolean
        On Error GoTo errSub
        'Diese Funktion schreibt 1 Daten in DB
        Dim nSQLtext As String
        Dim mDBcmd As New OleDbCommand

        ' Same normalisation as in Update: anything but "*" is stored as " ".
        If mWVERTRAG_BG.WVBloek <> "*" Then
            mWVERTRAG_BG.WVBloek = " "
        End If

        Replace_Az(mWVERTRAG_BG)


        ' The column list and the VALUES list correspond one to one, with 17 entries each. The six
        ' ? marks fall on WVBgarantieart, WVBnummer, WVBbemerkung, WVBloek, WVBaeuser and
        ' WVBeruser, matching the order in which the parameters are added below.
        nSQLtext = "INSERT INTO WVERTRAG_BG (WVBwvnr, WVBposnr, WVBgarantieart, WVBadnrbank, WVBadnrbankP, WVBbetrag, WVBdatausgestellt, WVBdatablauf, WVBdatrueckgabe, WVBstoreid, WVBnummer, WVBbemerkung, WVBloek, WVBaeda, WVBaeuser, WVBerda, WVBeruser) " & _
                   "VALUES (" & gAZ & mWVERTRAG_BG.WVBwvnr & gAZ & ", " & _
                                    gAZ & mWVERTRAG_BG.WVBposnr & gAZ & ", " & _
                                    "?, " & _
                                    gAZ & mWVERTRAG_BG.WVBadnrbank & gAZ & ", " & _
                                    gAZ & mWVERTRAG_BG.WVBadnrbankP & gAZ & ", " & _
                                    gAZ & StrFld(mWVERTRAG_BG.WVBbetrag) & gAZ & ", " & _
                                    gAZ & mWVERTRAG_BG.WVBdatausgestellt & gAZ & ", " & _
                                    gAZ & mWVERTRAG_BG.WVBdatablauf & gAZ & ", " & _
                                    gAZ & mWVERTRAG_BG.WVBdatrueckgabe & gAZ & ", " & _
                                    gAZ & mWVERTRAG_BG.WVBstoreid & gAZ & ", " & _
                                    "?, " & _
                                    "?, " & _
                                    "?, " & _
                                    gAZ & Now & gAZ & ", " & _
                                    "?, " & _
                                    gAZ & Now & gAZ & ", " & _
                                    "?)"

        mDBcmd = New OleDbCommand(nSQLtext, gCnn)
        mDBcmd.Parameters.AddWithValue("@WVBgarantieart", If(mWVERTRAG_BG.WVBgarantieart, ""))
        mDBcmd.Parameters.AddWithValue("@WVBnummer", If(mWVERTRAG_BG.WVBnummer, ""))
        mDBcmd.Parameters.AddWithValue("@WVBbemerkung", If(mWVERTRAG_BG.WVBbemerkung, ""))
        mDBcmd.Parameters.AddWithValue("@WVBloek", If(mWVERTRAG_BG.WVBloek, ""))
        mDBcmd.Parameters.AddWithValue("@WVBaeuser", If(gWinUser, ""))
        ' WVBeruser is also taken from gWinUser, so the creating and the last changing user start
        ' out the same.
        mDBcmd.Parameters.AddWithValue("@WVBeruser", If(gWinUser, ""))
        If OleCommand(mDBcmd, "WVERTRAG_BG") = False Then
            Exit Function
        End If

        Insert_WVERTRAG_BG = True
        Exit Function

errSub:
        ' DupKeyError inspects the error text to tell a duplicate key apart from other failures,
        ' so the user sees a specific message when the key already exists.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert WVERTRAG_BG")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert WVERTRAG_BG")
        End If

    End Function

    ''' <summary>
    ''' Returns a new object for the row with the given keys, or Nothing when no row matches. The
    ''' query inner-joins WVERTRAG on WVBwvnr = WVwvnr, so a row whose parent is missing also yields
    ''' Nothing. ADRESSE is left-joined, so a missing address still yields the record.
    ''' </summary>
    Public Function Read_WVERTRAG_BG(ByVal nWVBwvnr As Long, ByVal nWVBposnr As Long) As WVERTRAG_BG

        Dim mWVERTRAG_BG As New WVERTRAG_BG
        Dim mDBcmd As OleDbCommand
        Dim nSQLtext As String
        Dim myReader As OleDbDataReader

        'Diese Funktion liest 1 Daten

        On Error GoTo errSub
        nSQLtext = "SELECT " & gSQLlimit & " * FROM (( WVERTRAG_BG INNER JOIN WVERTRAG ON WVERTRAG_BG.WVBwvnr = WVERTRAG.WVwvnr)  " & _
                   "LEFT JOIN ADRESSE on WVERTRAG.WVadnr = ADRESSE.ADadnr)  " & _
                   "WHERE WVBwvnr = " & nWVBwvnr & " AND WVBposnr = " & nWVBposnr

        mDBcmd = New OleDbCommand(nSQLtext, gCnn)
        myReader = mDBcmd.ExecuteReader()

        ' Read is called once before HasRows is tested, so only the first returned row is used.
        myReader.Read()
        If myReader.HasRows Then

            ' Each column is passed through CheckDBNull, together with the enumObjectType member
            ' that matches the property's type, before it is assigned.
            mWVERTRAG_BG.WVBwvnr = CheckDBNull(myReader!WVBwvnr, enumObjectType.StrucLng)
            mWVERTRAG_BG.WVBposnr = CheckDBNull(myReader!WVBposnr, enumObjectType.StrucLng)
            mWVERTRAG_BG.WVBgarantieart = CheckDBNull(myReader!WVBgarantieart, enumObjectType.StrucStr)
            mWVERTRAG_BG.WVBadnrbank = CheckDBNull(myReader!WVBadnrbank, enumObjectType.StrucLng)
            mWVERTRAG_BG.WVBadnrbankP = CheckDBNull(myReader!WVBadnrbankP, enumObjectType.StrucLng)
            mWVERTRAG_BG.WVBbetrag = CheckDBNull(myReader!WVBbetrag, enumObjectType.StrucDec)
            mWVERTRAG_BG.WVBdatausgestellt = CheckDBNull(myReader!WVBdatausgestellt, enumObjectType.StrucDat)
            mWVERTRAG_BG.WVBdatablauf = CheckDBNull(myReader!WVBdatablauf, enumObjectType.StrucDat)
            mWVERTRAG_BG.WVBdatrueckgabe = CheckDBNull(myReader!WVBdatrueckgabe, enumObjectType.StrucDat)
            mWVERTRAG_BG.WVBstoreid = CheckDBNull(myReader!WVBstoreid, enumObjectType.StrucLng)
            mWVERTRAG_BG.WVBnummer = CheckDBNull(myReader!WVBnummer, enumObjectType.StrucStr)
            mWVERTRAG_BG.WVBbemerkung = CheckDBNull(myReader!WVBbemerkung, enumObjectType.StrucStr)
            mWVERTRAG_BG.WVBloek = CheckDBNull(myReader!WVBloek, enumObjectType.StrucStr)
            mWVERTRAG_BG.WVBaeda = CheckDBNull(myReader!WVBaeda, enumObjectType.StrucDat)
            mWVERTRAG_BG.WVBaeuser = CheckDBNull(myReader!WVBaeuser, enumObjectType.StrucStr)
            mWVERTRAG_BG.WVBerda = CheckDBNull(myReader!WVBerda, enumObjectType.StrucDat)
            mWVERTRAG_BG.WVBeruser = CheckDBNull(myReader!WVBeruser, enumObjectType.StrucStr)
            mWVERTRAG_BG.WVBmaildat = CheckDBNull(myReader!WVBmaildat, enumObjectType.StrucDat)
            ' ADsube is the only column from the joined tables that is copied into the object.
            mWVERTRAG_BG._ADsube = CheckDBNull(myReader!ADsube, enumObjectType.StrucStr)

        Else

            ' Returning Nothing tells the caller that no row matched.
            mWVERTRAG_BG = Nothing

        End If

        myReader.Close()

        Return mWVERTRAG_BG


errSub:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_WVERTRAG_BG")
        ' After an error the reader is closed if it was opened, and the function ends without a
        ' Return, so the caller receives Nothing, the same as for a missing row.
        If Not myReader Is Nothing AndAlso Not myReader.IsClosed Then
            myReader.Close()
        End If
    End Function

    ''' <summary>
    ''' Replaces every double quote (Chr(34)) with a single quote in the six text fields and returns
    ''' the same object. Because the argument refers to a class instance, the caller's object is
    ''' changed; for example, a WVBbemerkung of 12 "A" becomes 12 'A'.
    ''' </summary>
    Private Function Replace_Az(ByVal mWVERTRAG_BG) As WVERTRAG_BG

        mWVERTRAG_BG.WVBgarantieart = Replace(mWVERTRAG_BG.WVBgarantieart, Chr(34), "'")
        mWVERTRAG_BG.WVBnummer = Replace(mWVERTRAG_BG.WVBnummer, Chr(34), "'")
        mWVERTRAG_BG.WVBbemerkung = Replace(mWVERTRAG_BG.WVBbemerkung, Chr(34), "'")
        mWVERTRAG_BG.WVBloek = Replace(mWVERTRAG_BG.WVBloek, Chr(34), "'")
        mWVERTRAG_BG.WVBaeuser = Replace(mWVERTRAG_BG.WVBaeuser, Chr(34), "'")
        mWVERTRAG_BG.WVBeruser = Replace(mWVERTRAG_BG.WVBeruser, Chr(34), "'")

        Return mWVERTRAG_BG

    End Function

    Public Property WVBwvnr() As Long
        Get
            WVBwvnr = mWVBwvnr
        End Get
        Set(ByVal Value As Long)
            mWVBwvnr = Value
        End Set
    End Property
    Public Property WVBposnr() As Long
        Get
            WVBposnr = mWVBposnr
        End Get
        Set(ByVal Value As Long)
            mWVBposnr = Value
        End Set
    End Property
    Public Property WVBgarantieart() As String
        Get
            WVBgarantieart = mWVBgarantieart
        End Get
        Set(ByVal Value As String)
            mWVBgarantieart = Value
        End Set
    End Property
    Public Property WVBadnrbank() As Long
        Get
            WVBadnrbank = mWVBadnrbank
        End Get
        Set(ByVal Value As Long)
            mWVBadnrbank = Value
        End Set
    End Property
    Public Property WVBadnrbankP() As Long
        Get
            WVBadnrbankP = mWVBadnrbankP
        End Get
        Set(ByVal Value As Long)
            mWVBadnrbankP = Value
        End Set
    End Property
    Public Property WVBbetrag() As Decimal
        Get
            WVBbetrag = mWVBbetrag
        End Get
        Set(ByVal Value As Decimal)
            mWVBbetrag = Value
        End Set
    End Property
    Public Property WVBdatausgestellt() As Date
        Get
            WVBdatausgestellt = mWVBdatausgestellt
        End Get
        Set(ByVal Value As Date)
            mWVBdatausgestellt = Value
        End Set
    End Property
    Public Property WVBdatablauf() As Date
        Get
            WVBdatablauf = mWVBdatablauf
        End Get
        Set(ByVal Value As Date)
            mWVBdatablauf = Value
        End Set
    End Property

    Public Property WVBdatrueckgabe() As Date
        Get
            WVBdatrueckgabe = mWVBdatrueckgabe
        End Get
        Set(ByVal Value As Date)
            mWVBdatrueckgabe = Value
        End Set
    End Property

    Public Property WVBstoreid() As Long
        Get
            WVBstoreid = mWVBstoreid
        End Get
        Set(ByVal Value As Long)
            mWVBstoreid = Value
        End Set
    End Property

    Public Property WVBnummer() As String
        Get
            WVBnummer = mWVBnummer
        End Get
        Set(ByVal Value As String)
            mWVBnummer = Value
        End Set
    End Property
    Public Property WVBbemerkung() As String
        Get
            WVBbemerkung = mWVBbemerkung
        End Get
        Set(ByVal Value As String)
            mWVBbemerkung = Value
        End Set
    End Property
    Public Property WVBloek() As String
        Get
            WVBloek = mWVBloek
        End Get
        Set(ByVal Value As String)
            mWVBloek = Value
        End Set
    End Property
    Public Property WVBaeda() As Date
        Get
            WVBaeda = mWVBaeda
        End Get
        Set(ByVal Value As Date)
            mWVBaeda = Value
        End Set
    End Property
    Public Property WVBaeuser() As String
        Get
            WVBaeuser = mWVBaeuser
        End Get
        Set(ByVal Value As String)
            mWVBaeuser = Value
        End Set
    End Property
    Public Property WVBerda() As Date
        Get
            WVBerda = mWVBerda
        End Get
        Set(ByVal Value As Date)
            mWVBerda = Value
        End Set
    End Property
    Public Property WVBeruser() As String
        Get
            WVBeruser = mWVBeruser
        End Get
        Set(ByVal Value As String)
            mWVBeruser = Value
        End Set
    End Property
    ''' <summary>
    ''' The properties from here to _PJsachb expose the underscore-prefixed fields declared above;
    ''' _PJsachb reads and writes m_PJsacb.
    ''' </summary>
    Public Property _ADsube() As String
        Get
            _ADsube = m_ADsube
        End Get
        Set(ByVal value As String)
            m_ADsube = value
        End Set
    End Property
    Public Property _ADsubeB() As String
        Get
            _ADsubeB = m_ADsubeB
        End Get
        Set(ByVal value As String)
            m_ADsubeB = value
        End Set
    End Property
    Public Property _PJprojektnr() As Long
        Get
            _PJprojektnr = m_PJprojektnr
        End Get
        Set(ByVal value As Long)
            m_PJprojektnr = value
        End Set
    End Property
    Public Property _PJname() As String
        Get
            _PJname = m_PJname
        End Get
        Set(ByVal value As String)
            m_PJname = value
        End Set
    End Property
    Public Property _PJkurzzeichen() As String
        Get
            _PJkurzzeichen = m_PJkurzzeichen
        End Get
        Set(ByVal value As String)
            m_PJkurzzeichen = value
        End Set
    End Property
    Public Property _PJgarantie() As Date
        Get
            _PJgarantie = m_PJgarantie
        End Get
        Set(ByVal value As Date)
            m_PJgarantie = value
        End Set
    End Property
    Public Property _GEWgewerk() As String
        Get
            _GEWgewerk = m_GEWgewerk
        End Get
        Set(ByVal value As String)
            m_GEWgewerk = value
        End Set
    End Property
    Public Property _GEWbezeichnung() As String
        Get
            _GEWbezeichnung = m_GEWbezeichnung
        End Get
        Set(ByVal value As String)
            m_GEWbezeichnung = value
        End Set
    End Property
    Public Property _PJbereich() As String
        Get
            _PJbereich = m_PJbereich
        End Get
        Set(ByVal value As String)
            m_PJbereich = value
        End Set
    End Property
    Public Property _PJsachb() As String
        Get
            _PJsachb = m_PJsacb
        End Get
        Set(ByVal value As String)
            m_PJsacb = value
        End Set
    End Property
    ''' <summary>
    ''' Declared last, but this value belongs to the WVERTRAG_BG row itself; Read and Update use it,
    ''' while Insert does not.
    ''' </summary>
    Public Property WVBmaildat() As Date
        Get
            WVBmaildat = mWVBmaildat
        End Get
        Set(ByVal Value As Date)
            mWVBmaildat = Value
        End Set
    End Property
End Class
