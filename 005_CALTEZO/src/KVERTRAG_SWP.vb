' Maps one row of the KVERTRAG_SWP table, identified by the three columns KSPvertragsnr, KSPswnr
' and KSPposnr, onto an object whose properties mirror the columns. Instances act both as data
' holders and as gateways: the Read, Insert, Update and Delete methods are called on any instance
' and receive the row or its key values as parameters. Every statement runs on the shared
' connection GCON.syKonstanten.gCnn; writes go through syFunktionen.OleCommand, while reads open a
' data reader directly. Update first reads the stored row so CheckAEDA can compare change dates,
' and both Insert and Update pass the row through Replace_Az before binding its text. None of the
' database methods throws to its caller: each shows a message box and returns False or Nothing.
Imports System.Data.OleDb
Imports GCON.syFunktionen
Imports GCON.syKonstanten

Public Class KVERTRAG_SWP

    ''' <summary>
    ''' The first three fields hold the three-part key that every WHERE clause in this class filters
    ''' on.
    ''' </summary>
    Private mKSPvertragsnr As Long
    Private mKSPswnr As Long
    Private mKSPposnr As Long
    Private mKSPtext As String
    Private mKSPzahlung As String

    ''' <summary>
    ''' Amount and percentage fields; every write sends them through StrFld before they are wrapped
    ''' in gAZ.
    ''' </summary>
    Private mKSPanteilproz As Decimal
    Private mKSPnetto As Decimal
    Private mKSPmwstproz As Decimal
    Private mKSPmwst As Decimal
    Private mKSPbrutto As Decimal
    Private mKSPangefordert As Date

    Private mKSParechnungsnr As Long
    Private mKSParechnungspos As Long

    ''' <summary>
    ''' Change and creation audit fields; Insert and Update fill most of them from Now and gWinUser
    ''' instead of from these values.
    ''' </summary>
    Private mKSPaeda As Date
    Private mKSPaeuser As String
    Private mKSPerda As Date
    Private mKSPeruser As String

    Private m_KSKkzth As String
    ''' <summary>
    ''' Löscht Satz in Datenbank
    ''' </summary>
    Public Function Delete_KVERTRAG_SWP(ByVal mKVERTRAG_SWP As KVERTRAG_SWP) As Boolean
        '<EhHeader>
        On Error GoTo L0
        '</EhHeader>
        Dim sSQL As String
        Dim cmD As OleDbCommand

        sSQL = "DELETE FROM KVERTRAG_SWP WHERE " &
            "KSPvertragsnr = " & mKVERTRAG_SWP.KSPvertragsnr &
            " AND KSPswnr = " & mKVERTRAG_SWP.KSPswnr &
            " AND KSPposnr = " & mKVERTRAG_SWP.KSPposnr
        ' The key values are Longs, so they are concatenated into the WHERE clause without gAZ.
        cmD = New OleDbCommand(sSQL, GCON.syKonstanten.gCnn)
        ' The result depends only on what OleCommand reports; any exception raised on the way
        ' jumps to L0.
        If Not GCON.syFunktionen.OleCommand(cmD, "KVERTRAG_SWP") Then Return False
        Return True
        '<EhFooter>

L0:
        ' The caller only sees False; the error number and text reach the user through this
        ' message box.
        MsgBox(Err().Number & " " & Err().Description _
               , MsgBoxStyle.Critical, "Fehler in Delete_KVERTRAG_SWP")
        Return False
        '</EhFooter>
    End Function

    ''' <summary>
    ''' Ändert Satz in Datenbank
    ''' </summary>
    Public Function Update_KVERTRAG_SWP(ByVal mKVERTRAG_SWP As KVERTRAG_SWP) As Boolean

        Dim cmD As OleDbCommand
        Dim sSQL As String
        ' This instance exists only to call Read_KVERTRAG_SWP, and the read result then replaces
        ' it.
        Dim oKVERTRAG_SWP As New KVERTRAG_SWP
        '<EhHeader>
        On Error GoTo L0
        '</EhHeader>
        oKVERTRAG_SWP = oKVERTRAG_SWP.Read_KVERTRAG_SWP(mKVERTRAG_SWP.KSPvertragsnr, mKVERTRAG_SWP.KSPswnr,
                                                    mKVERTRAG_SWP.KSPposnr)
        ' If no stored row exists, Read returns Nothing, so reading its field raises an error that
        ' sends control to L0 and the method returns False. Otherwise CheckAEDA decides from the
        ' stored change date and the one the caller holds whether the update may go ahead.
        If Not CheckAEDA(oKVERTRAG_SWP.mKSPaeda, mKVERTRAG_SWP.KSPaeda) Then Return False
        ' Replace_Az turns double quotes into single quotes on the caller's own object, so the
        ' change is visible to the caller after this method returns.
        Replace_Az(mKVERTRAG_SWP)
        ' The key columns are set to the same values the WHERE clause matches, so this statement
        ' can never move a row to a new key. For example, row (5, 2, 1) is rewritten with 5, 2 and
        ' 1. KSPaeda takes Now rather than the caller's value. Dates are turned into text by
        ' concatenation, so their format follows the current culture.
        sSQL = "UPDATE KVERTRAG_SWP set KSPvertragsnr = " & gAZ & mKVERTRAG_SWP.KSPvertragsnr & gAZ &
                ", KSPswnr = " & gAZ & mKVERTRAG_SWP.KSPswnr & gAZ &
                ", KSPposnr = " & gAZ & mKVERTRAG_SWP.KSPposnr & gAZ &
                ", KSPtext = ?" &
                ", KSPzahlung = ?" &
                ", KSPanteilproz = " & gAZ & StrFld(mKVERTRAG_SWP.KSPanteilproz) & gAZ &
                ", KSPmwstproz = " & gAZ & StrFld(mKVERTRAG_SWP.KSPmwstproz) & gAZ &
                ", KSPnetto = " & gAZ & StrFld(mKVERTRAG_SWP.KSPnetto) & gAZ &
                ", KSPmwst = " & gAZ & StrFld(mKVERTRAG_SWP.KSPmwst) & gAZ &
                ", KSPbrutto = " & gAZ & StrFld(mKVERTRAG_SWP.KSPbrutto) & gAZ &
                ", KSPangefordert = " & gAZ & mKVERTRAG_SWP.KSPangefordert & gAZ &
                ", KSParechnungsnr = " & gAZ & mKVERTRAG_SWP.KSParechnungsnr & gAZ &
                ", KSParechnungspos = " & gAZ & mKVERTRAG_SWP.KSParechnungspos & gAZ &
                ", KSPaeda = " & gAZ & Now & gAZ &
                ", KSPaeuser = ?" &
                ", KSPerda = " & gAZ & mKVERTRAG_SWP.KSPerda & gAZ &
                ", KSPeruser = ?" &
                "  WHERE KSPvertragsnr = " & mKVERTRAG_SWP.KSPvertragsnr &
                " AND KSPswnr = " & mKVERTRAG_SWP.KSPswnr &
                " AND KSPposnr = " & mKVERTRAG_SWP.KSPposnr

        ' OleDb binds "?" by position, so the four AddWithValue calls must stay in the order
        ' KSPtext, KSPzahlung, KSPaeuser, KSPeruser. A Nothing string is bound as "". KSPaeuser
        ' receives the current gWinUser, while KSPeruser keeps the caller's value.
        cmD = New OleDbCommand(sSQL, GCON.syKonstanten.gCnn)
        cmD.Parameters.AddWithValue("?", If(mKVERTRAG_SWP.KSPtext, ""))
        cmD.Parameters.AddWithValue("?", If(mKVERTRAG_SWP.KSPzahlung, ""))
        cmD.Parameters.AddWithValue("?", If(gWinUser, ""))
        cmD.Parameters.AddWithValue("?", If(mKVERTRAG_SWP.KSPeruser, ""))
        If Not GCON.syFunktionen.OleCommand(cmD, "KVERTRAG_SWP") Then Return False
        Return True
        '<EhFooter>

L0:
        ' Reached both from the missing-row case and from any failure while building or running
        ' the statement.
        MsgBox(Err().Number & " " & Err().Description _
               , MsgBoxStyle.Critical, "Fehler in Update KVERTRAG_SWP")
        Return False
        '</EhFooter>
    End Function
    ''' <summary>
    ''' Ändert die Werte in Datenbank
    ''' </summary>
    Public Function Update_KVERTRAG_SWP_werte(ByVal mKVERTRAG_SWP As KVERTRAG_SWP) As Boolean

        Dim cmD As OleDbCommand
        Dim sSQL As String
        Dim oKVERTRAG_SWP As New KVERTRAG_SWP
        '<EhHeader>
        On Error GoTo L0
        '</EhHeader>
        sSQL = "UPDATE KVERTRAG_SWP set" &
                " KSPanteilproz = " & gAZ & StrFld(mKVERTRAG_SWP.KSPanteilproz) & gAZ &
                ", KSPmwstproz = " & gAZ & StrFld(mKVERTRAG_SWP.KSPmwstproz) & gAZ &
                ", KSPnetto = " & gAZ & StrFld(mKVERTRAG_SWP.KSPnetto) & gAZ &
                ", KSPmwst = " & gAZ & StrFld(mKVERTRAG_SWP.KSPmwst) & gAZ &
                ", KSPbrutto = " & gAZ & StrFld(mKVERTRAG_SWP.KSPbrutto) & gAZ &
                "  WHERE KSPvertragsnr = " & mKVERTRAG_SWP.KSPvertragsnr &
                " AND KSPswnr = " & mKVERTRAG_SWP.KSPswnr &
                " AND KSPposnr = " & mKVERTRAG_SWP.KSPposnr

        ' Unlike Update_KVERTRAG_SWP, this writes only the five amount and percentage columns. It
        ' calls neither CheckAEDA nor Replace_Az and leaves KSPaeda and KSPaeuser untouched.
        cmD = New OleDbCommand(sSQL, GCON.syKonstanten.gCnn)
        If Not GCON.syFunktionen.OleCommand(cmD, "KVERTRAG_SWP") Then Return False
        Return True
        '<EhFooter>

L0:
        MsgBox(Err().Number & " " & Err().Description _
               , MsgBoxStyle.Critical, "Fehler in Update KVERTRAG_SWP_werte")
        Return False
        '</EhFooter>
    End Function

    ''' <summary>
    ''' Tabelle wird mit den aktuellen Werten bespielt
    ''' </summary>
    Public Function Insert_KVERTRAG_SWP(ByVal nKVERTRAG_SWP As KVERTRAG_SWP) As Boolean

        '<EhHeader>
        On Error GoTo L0
        '</EhHeader>
        Replace_Az(nKVERTRAG_SWP)
        ' The column list puts KSPnetto before KSPmwstproz, and the VALUES list follows that same
        ' order; any reordering must change both lists together. KSPaeda and KSPerda both receive
        ' Now, ignoring the dates on the object.
        Dim sSQL As String = "INSERT INTO KVERTRAG_SWP " &
            "(KSPvertragsnr, KSPswnr, KSPposnr, KSPtext, KSPzahlung, KSPanteilproz, KSPnetto, KSPmwstproz, KSPmwst, KSPbrutto, KSPangefordert, KSParechnungsnr, " &
             "KSParechnungspos, KSPaeda, KSPaeuser, KSPerda, KSPeruser) " &
            "VALUES (" &
             gAZ & nKVERTRAG_SWP.KSPvertragsnr & gAZ & ", " &
             gAZ & nKVERTRAG_SWP.KSPswnr & gAZ & ", " &
             gAZ & nKVERTRAG_SWP.KSPposnr & gAZ & ", " &
             "?, " &
             "?, " &
            gAZ & StrFld(nKVERTRAG_SWP.KSPanteilproz) & gAZ & ", " &
            gAZ & StrFld(nKVERTRAG_SWP.KSPnetto) & gAZ & ", " &
            gAZ & StrFld(nKVERTRAG_SWP.KSPmwstproz) & gAZ & ", " &
            gAZ & StrFld(nKVERTRAG_SWP.KSPmwst) & gAZ & ", " &
            gAZ & StrFld(nKVERTRAG_SWP.KSPbrutto) & gAZ & ", " &
             gAZ & nKVERTRAG_SWP.KSPangefordert & gAZ & ", " &
             gAZ & nKVERTRAG_SWP.KSParechnungsnr & gAZ & ", " &
             gAZ & nKVERTRAG_SWP.KSParechnungspos & gAZ & ", " &
             gAZ & Now & gAZ & ", " &
             "?, " &
             gAZ & Now & gAZ & ", " &
             "?)"
        ' The four positional parameters fill KSPtext, KSPzahlung, KSPaeuser and KSPeruser in that
        ' order, and both user columns get gWinUser.
        Dim cmD As New OleDbCommand(sSQL, GCON.syKonstanten.gCnn)
        cmD.Parameters.AddWithValue("?", If(nKVERTRAG_SWP.KSPtext, ""))
        cmD.Parameters.AddWithValue("?", If(nKVERTRAG_SWP.KSPzahlung, ""))
        cmD.Parameters.AddWithValue("?", If(gWinUser, ""))
        cmD.Parameters.AddWithValue("?", If(gWinUser, ""))
        If Not GCON.syFunktionen.OleCommand(cmD, "KVERTRAG_SWP") Then Return False
        Return True
        '<EhFooter>

L0:
        ' DupKeyError inspects the error text; when a row with the same three-part key already
        ' exists, the user gets a specific message instead of the raw error. Both branches return
        ' False.
        If DupKeyError(Err().Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden" _
                   , MsgBoxStyle.Critical, "Fehler in Insert KVERTRAG_SWP")
            Return False
        Else
            MsgBox("Fehler: " & Err().Number & " - " & Err().Description _
                   , MsgBoxStyle.Critical, "Fehler in Insert KVERTRAG_SWP")
        End If
        Return False
        '</EhFooter>
    End Function

    ''' <summary>
    ''' Lesefunktion, Return als Objekt
    ''' </summary>
    Public Function Read_KVERTRAG_SWP(ByVal nKSPvertragsnr As Long, ByVal nKSPswnr As Long, ByVal nKSPposnr As Long) As KVERTRAG_SWP
        Dim cmD As OleDbCommand
        Dim Dr As OleDbDataReader
        Dim sSQL As String
        ' This is the result object, which the not-found branch replaces with Nothing.
        Dim oKVERTRAG_SWP As New KVERTRAG_SWP

        '<EhHeader>
        On Error GoTo L0
        '</EhHeader>
        sSQL = "SELECT * FROM KVERTRAG_SWP WHERE " _
        & "KSPvertragsnr = " & nKSPvertragsnr _
        & " AND KSPswnr = " & nKSPswnr _
        & " AND KSPposnr = " & nKSPposnr
        cmD = New OleDbCommand(sSQL, GCON.syKonstanten.gCnn)
        ' The reader is opened directly on gCnn rather than through OleCommand, so errors here go
        ' straight to L0.
        Dr = cmD.ExecuteReader()

        ' Read() moves to the first row, and HasRows tells whether the query returned any row at
        ' all. Only that first row is copied. For example, key (5, 2, 1) with no matching row
        ' makes the method return Nothing.
        Dr.Read()
        If Dr.HasRows Then
            ' Each column value passes through CheckDBNull, with an enumObjectType hint chosen per
            ' column, before it is assigned to its property.
            oKVERTRAG_SWP.KSPvertragsnr = CheckDBNull(Dr("KSPvertragsnr"), enumObjectType.StrType)
            oKVERTRAG_SWP.KSPswnr = CheckDBNull(Dr("KSPswnr"), enumObjectType.StrType)
            oKVERTRAG_SWP.KSPposnr = CheckDBNull(Dr("KSPposnr"), enumObjectType.StrType)
            oKVERTRAG_SWP.KSPtext = CheckDBNull(Dr("KSPtext"))
            oKVERTRAG_SWP.KSPzahlung = CheckDBNull(Dr("KSPzahlung"))
            oKVERTRAG_SWP.KSPanteilproz = CheckDBNull(Dr("KSPanteilproz"), enumObjectType.CurType)
            oKVERTRAG_SWP.KSPnetto = CheckDBNull(Dr("KSPnetto"), enumObjectType.CurType)
            oKVERTRAG_SWP.KSPmwstproz = CheckDBNull(Dr("KSPmwstproz"), enumObjectType.CurType)
            oKVERTRAG_SWP.KSPmwst = CheckDBNull(Dr("KSPmwst"), enumObjectType.CurType)
            oKVERTRAG_SWP.KSPbrutto = CheckDBNull(Dr("KSPbrutto"), enumObjectType.CurType)
            oKVERTRAG_SWP.KSPangefordert = CheckDBNull(Dr("KSPangefordert"), enumObjectType.DatumType)
            oKVERTRAG_SWP.KSParechnungsnr = CheckDBNull(Dr("KSParechnungsnr"), enumObjectType.StrType)
            oKVERTRAG_SWP.KSParechnungspos = CheckDBNull(Dr("KSParechnungspos"), enumObjectType.StrType)
            oKVERTRAG_SWP.KSPaeda = CheckDBNull(Dr("KSPaeda"), enumObjectType.DatumType)
            oKVERTRAG_SWP.KSPaeuser = CheckDBNull(Dr("KSPaeuser"))
            oKVERTRAG_SWP.KSPerda = CheckDBNull(Dr("KSPerda"), enumObjectType.DatumType)
            oKVERTRAG_SWP.KSPeruser = CheckDBNull(Dr("KSPeruser"))
        Else
            oKVERTRAG_SWP = Nothing
        End If
        ' The reader is closed on both the found and the not-found path before returning.
        Dr.Close()
        Return oKVERTRAG_SWP
        '<EhFooter>

L0:
        MsgBox(Err().Number & " " & Err().Description _
               , MsgBoxStyle.Critical, "Fehler in Read_KVERTRAG_SWP")
        ' Dr is still Nothing if ExecuteReader itself failed, hence the check before closing.
        If Dr IsNot Nothing AndAlso Not Dr.IsClosed Then Dr.Close()
        Return Nothing
        '</EhFooter>
    End Function
    ''' <summary>
    ''' The parameter is typed Object, so these property accesses are late-bound. Each replacement
    ''' changes the passed object itself; for example, the text Typ "A" becomes Typ 'A'.
    ''' </summary>
    Private Function Replace_Az(ByVal mKVERTRAG_SWP As Object) As KVERTRAG_SWP
        mKVERTRAG_SWP.KSPtext = Replace(mKVERTRAG_SWP.KSPtext, Chr(34), "'")
        mKVERTRAG_SWP.KSPzahlung = Replace(mKVERTRAG_SWP.KSPzahlung, Chr(34), "'")
        mKVERTRAG_SWP.KSPaeuser = Replace(mKVERTRAG_SWP.KSPaeuser, Chr(34), "'")
        mKVERTRAG_SWP.KSPeruser = Replace(mKVERTRAG_SWP.KSPeruser, Chr(34), "'")
        Return mKVERTRAG_SWP
    End Function

    ''' <summary>
    ''' KSPvertragsnr, KSPswnr and KSPposnr together form the key used by Read, Update, Update_werte
    ''' and Delete.
    ''' </summary>
    Public Property KSPvertragsnr() As Long
        Get
            Return mKSPvertragsnr
        End Get

        Set(ByVal Value As Long)
            mKSPvertragsnr = Value
        End Set
    End Property

    Public Property KSPswnr() As Long
        Get
            Return mKSPswnr
        End Get

        Set(ByVal Value As Long)
            mKSPswnr = Value
        End Set
    End Property

    Public Property KSPposnr() As Long
        Get
            Return mKSPposnr
        End Get

        Set(ByVal Value As Long)
            mKSPposnr = Value
        End Set
    End Property

    Public Property KSPtext() As String
        Get
            Return mKSPtext
        End Get

        Set(ByVal Value As String)
            mKSPtext = Value
        End Set
    End Property

    Public Property KSPzahlung() As String
        Get
            Return mKSPzahlung
        End Get

        Set(ByVal Value As String)
            mKSPzahlung = Value
        End Set
    End Property

    Public Property KSPanteilproz() As Decimal
        Get
            Return mKSPanteilproz
        End Get
        Set(ByVal Value As Decimal)
            mKSPanteilproz = Value
        End Set
    End Property

    Public Property KSPmwstproz() As Decimal
        Get
            Return mKSPmwstproz
        End Get
        Set(ByVal Value As Decimal)
            mKSPmwstproz = Value
        End Set
    End Property

    Public Property KSPnetto() As Decimal
        Get
            Return mKSPnetto
        End Get

        Set(ByVal Value As Decimal)
            mKSPnetto = Value
        End Set
    End Property

    Public Property KSPmwst() As Decimal
        Get
            Return mKSPmwst
        End Get

        Set(ByVal Value As Decimal)
            mKSPmwst = Value
        End Set
    End Property

    Public Property KSPbrutto() As Decimal
        Get
            Return mKSPbrutto
        End Get

        Set(ByVal Value As Decimal)
            mKSPbrutto = Value
        End Set
    End Property

    Public Property KSPangefordert() As Date
        Get
            Return mKSPangefordert
        End Get

        Set(ByVal Value As Date)
            mKSPangefordert = Value
        End Set
    End Property

    Public Property KSParechnungsnr() As Long
        Get
            Return mKSParechnungsnr
        End Get

        Set(ByVal Value As Long)
            mKSParechnungsnr = Value
        End Set
    End Property

    Public Property KSParechnungspos() As Long
        Get
            Return mKSParechnungspos
        End Get

        Set(ByVal Value As Long)
            mKSParechnungspos = Value
        End Set
    End Property

    ''' <summary>
    ''' Read fills this with the stored change date, and Update compares the caller's copy against
    ''' the database before writing.
    ''' </summary>
    Public Property KSPaeda() As Date
        Get
            Return mKSPaeda
        End Get

        Set(ByVal Value As Date)
            mKSPaeda = Value
        End Set
    End Property

    Public Property KSPaeuser() As String
        Get
            Return mKSPaeuser
        End Get

        Set(ByVal Value As String)
            mKSPaeuser = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert sets the creation date to Now; Update writes back whatever value the object carries.
    ''' </summary>
    Public Property KSPerda() As Date
        Get
            Return mKSPerda
        End Get

        Set(ByVal Value As Date)
            mKSPerda = Value
        End Set
    End Property

    Public Property KSPeruser() As String
        Get
            Return mKSPeruser
        End Get

        Set(ByVal Value As String)
            mKSPeruser = Value
        End Set
    End Property

    ''' <summary>
    ''' No statement in this class reads or writes this value, so it lives only in memory on the
    ''' object.
    ''' </summary>
    Public Property _KSKkzth() As String
        Get
            Return m_KSKkzth
        End Get

        Set(ByVal Value As String)
            m_KSKkzth = Value
        End Set
    End Property
End Class
