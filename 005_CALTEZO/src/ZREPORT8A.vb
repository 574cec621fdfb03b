' Assembles one row of the ZREPORT8A table from a sales contract and writes it to the database
' through the shared connection gCnn. The caller fills the properties first and then passes the
' object to Insert_ZREPORT8A. That method replaces double quotes in some text fields and sums the
' contract's position amounts into Nebenkosten and Gesamt. It then inserts every property as one
' row. Numbers are written into the SQL text, while text fields go in as positional OleDb
' parameters.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class ZREPORT8A


    ''' <summary>
    ''' Backing fields for the public properties below; Insert_ZREPORT8A reads them only through the
    ''' properties of the instance it is given, which need not be Me.
    ''' </summary>
    Private mPJprojektnr As Long
    Private mKVKvertragsnr As Long
    Private mKaeufer As String
    Private mTops As String
    Private mTopsPar As String
    Private mKVTeinheitennr As String
    Private mKVTeinheitenart As String
    Private mKVTtext As String
    Private mKVTnetto As Decimal
    Private mKVTmwst As Decimal
    Private mKVTmwstproz As Decimal
    Private mKVTbrutto As Decimal
    Private mTOPparifizierung As String
    Private mKaufpreis As Decimal
    Private mNebenkosten As Decimal
    Private mGesamt As Decimal
    Private mBezahlt As Decimal
    Private mZinsen As Decimal
    Private mKaufpreisNetto As Decimal
    Private mKaufpreisMwst As Decimal
    Private mMPnetto As Decimal
    Private mMPmwstproz As Decimal
    Private mMPmwst As Decimal
    Private mMPbrutto As Decimal



    ''' <summary>
    ''' Returns True only when OleCommand reports success; a duplicate key or any other runtime
    ''' error shows a message box and returns False instead of throwing.
    ''' </summary>
    Public Function Insert_ZREPORT8A(mZREPORT8A As ZREPORT8A) As Boolean
        'so wie die View KVERTRAG_V03


        On Error GoTo L0
        ' Replace_Az changes the passed object itself, because a class instance is passed by
        ' reference value, so its return value can be ignored here.
        Replace_Az(mZREPORT8A)
        Dim hsql As String

        ' Sums KVPbrutto of the contract's 'V' positions with a negative position number; this
        ' result overwrites any Nebenkosten the caller had set.
        hsql = "SELECT Sum(KVPbrutto) as NeKo FROM KVERTRAG LEFT JOIN KVERTRAG_POS on KVERTRAG.KVKvertragsnr = KVERTRAG_POS.KVPvertragsnr WHERE KVKprojektnr  = " & mZREPORT8A.PJprojektnr & " AND KVKvertragsnr = " & mZREPORT8A.KVKvertragsnr & " AND KVKvertragsart = '1' AND KVPpositionsart = 'V' AND KVPposnr < 0"


        Dim cmdn As OleDb.OleDbCommand = New OleDb.OleDbCommand(hsql, gCnn)
        Dim drn = cmdn.ExecuteReader()

        If drn.HasRows Then
            drn.Read()
            ' A SUM over no matching rows yields NULL, so the value goes through CheckDBNull
            ' before it is assigned to a Decimal property.
            mZREPORT8A.Nebenkosten = CheckDBNull(drn.Item("NeKo"), enumObjectType.TypeDecimalType)
        End If
        drn.Close()

        ' Second sum, over all positions whose kind is not 'V', with no limit on the position
        ' number; it is not stored on its own but only folded into Gesamt.
        hsql = "SELECT Sum(KVPbrutto) as MeMiKo FROM KVERTRAG LEFT JOIN KVERTRAG_POS on KVERTRAG.KVKvertragsnr = KVERTRAG_POS.KVPvertragsnr WHERE KVKprojektnr  = " & mZREPORT8A.PJprojektnr & " AND KVKvertragsnr = " & mZREPORT8A.KVKvertragsnr & " AND KVKvertragsart = '1' AND KVPpositionsart <> 'V'"

        cmdn = New OleDb.OleDbCommand(hsql, gCnn)
        drn = cmdn.ExecuteReader()

        If drn.HasRows Then
            drn.Read()
            ' Depends on Nebenkosten from the first query, so the two queries must stay in this
            ' order. Example: Kaufpreis 200000, Nebenkosten 5000 and MeMiKo 1500 give Gesamt
            ' 206500.
            mZREPORT8A.Gesamt = mZREPORT8A.Kaufpreis + mZREPORT8A.Nebenkosten + CheckDBNull(drn.Item("MeMiKo"), enumObjectType.TypeDecimalType)
        Else
            ' Without a result row, Gesamt is just Kaufpreis plus Nebenkosten.
            mZREPORT8A.Gesamt = mZREPORT8A.Kaufpreis + mZREPORT8A.Nebenkosten
        End If

        drn.Close()

        ' The numeric columns are formatted by StrFld and wrapped in gAZ directly in the statement
        ' text, while the seven text columns are "?" placeholders filled by parameters below.
        hsql = "INSERT INTO ZREPORT8A (" & _
               "PJprojektnr, KVKvertragsnr, Kaeufer, Tops, TopsPar, KVTeinheitennr, KVTeinheitenart, KVTtext, KVTnetto, KVTmwst, KVTmwstproz, " & _
               "KVTbrutto, TOPparifizierung, " & _
               "KaufpreisNetto, KaufpreisMwst, " & _
               "Kaufpreis, Nebenkosten, " & _
               "MPnetto, MPmwstproz, MPmwst, MPbrutto, " & _
               "Gesamt, Bezahlt, Zinsen" & _
               ") " & _
               "VALUES (" & _
               gAZ & mZREPORT8A.PJprojektnr & gAZ & ", " & _
               gAZ & mZREPORT8A.KVKvertragsnr & gAZ & ", " & _
               "?, " & _
               "?, " & _
               "?, " & _
               "?, " & _
               "?, " & _
               "?, " & _
               gAZ & StrFld(mZREPORT8A.KVTnetto) & gAZ & ", " & _
               gAZ & StrFld(mZREPORT8A.KVTmwst) & gAZ & ", " & _
               gAZ & StrFld(mZREPORT8A.KVTmwstproz) & gAZ & ", " & _
               gAZ & StrFld(mZREPORT8A.KVTbrutto) & gAZ & ", " & _
               "?, " & _
               gAZ & StrFld(mZREPORT8A.KaufpreisNetto) & gAZ & ", " & _
               gAZ & StrFld(mZREPORT8A.KaufpreisMwst) & gAZ & ", " & _
               gAZ & StrFld(mZREPORT8A.Kaufpreis) & gAZ & ", " & _
               gAZ & StrFld(mZREPORT8A.Nebenkosten) & gAZ & ", " & _
               gAZ & StrFld(mZREPORT8A.MPnetto) & gAZ & ", " & _
               gAZ & StrFld(mZREPORT8A.MPmwstproz) & gAZ & ", " & _
               gAZ & StrFld(mZREPORT8A.MPmwst) & gAZ & ", " & _
               gAZ & StrFld(mZREPORT8A.MPbrutto) & gAZ & ", " & _
               gAZ & StrFld(mZREPORT8A.Gesamt) & gAZ & ", " & _
               gAZ & StrFld(mZREPORT8A.Bezahlt) & gAZ & ", " & _
               gAZ & StrFld(mZREPORT8A.Zinsen) & gAZ & ")"

        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(hsql, gCnn)
        ' OleDb binds "?" placeholders by position, not by the names given here, so these calls
        ' must follow the placeholder order in the column list: Kaeufer, Tops, TopsPar,
        ' KVTeinheitennr, KVTeinheitenart, KVTtext.
        cmd.Parameters.AddWithValue("@Kaeufer", If(mZREPORT8A.Kaeufer, ""))
        cmd.Parameters.AddWithValue("@Tops", If(mZREPORT8A.Tops, ""))
        cmd.Parameters.AddWithValue("@TopsPar", If(mZREPORT8A.TopsPar, ""))
        cmd.Parameters.AddWithValue("@KVTeinheitennr", If(mZREPORT8A.KVTeinheitennr, ""))
        cmd.Parameters.AddWithValue("@KVTeinheitenart", If(mZREPORT8A.KVTeinheitenart, ""))
        cmd.Parameters.AddWithValue("@KVTtext", If(mZREPORT8A.KVTtext, ""))
        ' TOPparifizierung is added last because its placeholder comes after KVTbrutto, behind the
        ' four KVT amounts written as literals.
        cmd.Parameters.AddWithValue("@TOPparifizierung", If(mZREPORT8A.TOPparifizierung, ""))
        ' If OleCommand returns False, Exit Function leaves with the Boolean default, False.
        If OleCommand(cmd, "ZREPORT8A") Then
            Return True
        End If
        Exit Function

L0:
        ' DupKeyError decides from the error text alone whether the failure was a duplicate key,
        ' which gets its own message.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ZREPORT8A")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ZREPORT8A")
        End If
        Return False

    End Function


    ''' <summary>
    ''' The parameter has no declared type, so these member accesses are resolved at run time; only
    ''' these four text fields get double quotes replaced by single quotes, and Tops, TopsPar and
    ''' TOPparifizierung are left unchanged.
    ''' </summary>
    Private Function Replace_Az(mZREPORT8A) As ZREPORT8A
        ' Verwendung: damit keine Fehler in die Datenbank geschrieben werden.
        mZREPORT8A.Kaeufer = Replace(mZREPORT8A.Kaeufer, Chr(34), "'")
        mZREPORT8A.KVTeinheitennr = Replace(mZREPORT8A.KVTeinheitennr, Chr(34), "'")
        mZREPORT8A.KVTeinheitenart = Replace(mZREPORT8A.KVTeinheitenart, Chr(34), "'")
        mZREPORT8A.KVTtext = Replace(mZREPORT8A.KVTtext, Chr(34), "'")

        Return mZREPORT8A
    End Function


    Public Property PJprojektnr As Long
        Get
            Return mPJprojektnr
        End Get
        Set(ByVal Value As Long)
            mPJprojektnr = Value
        End Set
    End Property
    Public Property KVKvertragsnr As Long
        Get
            Return mKVKvertragsnr
        End Get
        Set(ByVal Value As Long)
            mKVKvertragsnr = Value
        End Set
    End Property

    Public Property Kaeufer As String
        Get
            Return mKaeufer
        End Get
        Set(ByVal Value As String)
            mKaeufer = Value
        End Set
    End Property

    Public Property Tops As String
        Get
            Return mTops
        End Get
        Set(ByVal Value As String)
            mTops = Value
        End Set
    End Property

    Public Property TopsPar As String
        Get
            Return mTopsPar
        End Get
        Set(ByVal Value As String)
            mTopsPar = Value
        End Set
    End Property

    Public Property KVTeinheitennr As String
        Get
            Return mKVTeinheitennr
        End Get
        Set(ByVal Value As String)
            mKVTeinheitennr = Value
        End Set
    End Property

    Public Property KVTeinheitenart As String
        Get
            Return mKVTeinheitenart
        End Get
        Set(ByVal Value As String)
            mKVTeinheitenart = Value
        End Set
    End Property

    Public Property KVTtext As String
        Get
            Return mKVTtext
        End Get
        Set(ByVal Value As String)
            mKVTtext = Value
        End Set
    End Property

    Public Property KVTnetto As Decimal
        Get
            Return mKVTnetto
        End Get
        Set(ByVal Value As Decimal)
            mKVTnetto = Value
        End Set
    End Property

    Public Property KVTmwst As Decimal
        Get
            Return mKVTmwst
        End Get
        Set(ByVal Value As Decimal)
            mKVTmwst = Value
        End Set
    End Property

    Public Property KVTmwstproz As Decimal
        Get
            Return mKVTmwstproz
        End Get
        Set(ByVal Value As Decimal)
            mKVTmwstproz = Value
        End Set
    End Property

    Public Property KVTbrutto As Decimal
        Get
            Return mKVTbrutto
        End Get
        Set(ByVal Value As Decimal)
            mKVTbrutto = Value
        End Set
    End Property

    Public Property TOPparifizierung As String
        Get
            Return mTOPparifizierung
        End Get
        Set(ByVal Value As String)
            mTOPparifizierung = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before Insert_ZREPORT8A is called, since Gesamt is computed from it there.
    ''' </summary>
    Public Property Kaufpreis As Decimal
        Get
            Return mKaufpreis
        End Get
        Set(ByVal Value As Decimal)
            mKaufpreis = Value
        End Set
    End Property
    Public Property KaufpreisNetto As Decimal
        Get
            Return mKaufpreisNetto
        End Get
        Set(ByVal Value As Decimal)
            mKaufpreisNetto = Value
        End Set
    End Property
    Public Property KaufpreisMwst As Decimal
        Get
            Return mKaufpreisMwst
        End Get
        Set(ByVal Value As Decimal)
            mKaufpreisMwst = Value
        End Set
    End Property
    ''' <summary>
    ''' Set by Insert_ZREPORT8A from the contract positions, so a value set by the caller is
    ''' replaced before the row is written.
    ''' </summary>
    Public Property Nebenkosten As Decimal
        Get
            Return mNebenkosten
        End Get
        Set(ByVal Value As Decimal)
            mNebenkosten = Value
        End Set
    End Property

    Public Property MPnetto As Decimal
        Get
            Return mMPnetto
        End Get
        Set(ByVal Value As Decimal)
            mMPnetto = Value
        End Set
    End Property

    Public Property MPmwstproz As Decimal
        Get
            Return mMPmwstproz
        End Get
        Set(ByVal Value As Decimal)
            mMPmwstproz = Value
        End Set
    End Property

    Public Property MPmwst As Decimal
        Get
            Return mMPmwst
        End Get
        Set(ByVal Value As Decimal)
            mMPmwst = Value
        End Set
    End Property

    Public Property MPbrutto As Decimal
        Get
            Return mMPbrutto
        End Get
        Set(ByVal Value As Decimal)
            mMPbrutto = Value
        End Set
    End Property

    ''' <summary>
    ''' Computed in Insert_ZREPORT8A as Kaufpreis plus Nebenkosten plus the sum of the non-'V'
    ''' positions.
    ''' </summary>
    Public Property Gesamt As Decimal
        Get
            Return mGesamt
        End Get
        Set(ByVal Value As Decimal)
            mGesamt = Value
        End Set
    End Property
    Public Property Bezahlt As Decimal
        Get
            Return mBezahlt
        End Get
        Set(ByVal Value As Decimal)
            mBezahlt = Value
        End Set
    End Property
    ''' <summary>
    ''' Written unchanged to the Zinsen column; nothing in this class computes it.
    ''' </summary>
    Public Property Zinsen As Decimal
        Get
            Return mZinsen
        End Get
        Set(ByVal Value As Decimal)
            mZinsen = Value
        End Set
    End Property

End Class
