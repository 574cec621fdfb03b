Imports GCON.syFunktionen
Imports GCON.syKonstanten

''' <summary>
''' One GEWHST row with its own read, insert, update and delete methods. Every successful write also
''' moves GWHbetrag into the cost-centre totals of the GEWERKE records the row refers to, through
''' Korr_KS.
''' </summary>
Public Class GEWHST
    Private mGWHid As Long
    Private mGWHprojektnr As Long

    Private mGWHbaulos As String
    Private mGWHgewgruppe As String
    Private mGWHgewerknr As String
    Private mGWHbezeichnung As String
    Private mGWHbetrag As Decimal
    Private mGWHgewgruppe2 As String
    Private mGWHgewerknr2 As String
    Private mGWHaeda As Date
    Private mGWHaeuser As String

    Public Function Delete_GEWHST(ByVal mGEWHST As GEWHST) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim mSql As String
        Dim b As Boolean

        On Error GoTo Loesch_Fehler
        ' Deletes by GWHid only. The correction below uses the fields of the passed object, not
        ' the stored row, so that object must match the database for the reversal to cancel what
        ' the insert added.
        mSql = "DELETE FROM GEWHST WHERE GWHid = " & CStr(mGEWHST.GWHid)
        cmd = New OleDb.OleDbCommand(mSql, GCON.syKonstanten.gCnn)
        b = OleCommand(cmd, "GEWHST")
        ' When OleCommand reports failure, the cost centres are left untouched.
        If b = False Then Return False

        ' korrektur in kostenstelle
        Korr_KS(mGEWHST, -1D)

        Return True
Loesch_Fehler:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_GEWHST")
        Return False

    End Function
    Public Function Update_GEWHST(ByVal mGEWHST As GEWHST) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim mSql As String
        Dim rGewHst As New GEWHST()
        On Error GoTo Upd_Fehler

        ' The stored row must be read before the UPDATE runs, because afterwards it would already
        ' hold the new values and its amount could not be taken back.
        rGewHst = rGewHst.Read_GEWHST(mGEWHST.GWHid)
        ' Replace_Az changes the caller's object in place; its return value is not used.
        Replace_Az(mGEWHST)
        mSql = "UPDATE GEWHST set " & _
                       "GWHid = ?, " & _
                       "GWHprojektnr = ?, " & _
                       "GWHbaulos = ?, " & _
                       "GWHgewgruppe = ?, " & _
                       "GWHgewerknr = ?, " & _
                       "GWHbezeichnung = ?, " & _
                       "GWHbetrag = ?, " & _
                       "GWHgewgruppe2 = ?, " & _
                       "GWHgewerknr2 = ?, " & _
                       "GWHaeda = ?, " & _
                       "GWHaeuser = ?  " & _
                   "WHERE GWHid = " & CStr(mGEWHST.GWHid)
        cmd = New OleDb.OleDbCommand(mSql, GCON.syKonstanten.gCnn)
        ' OleDb binds "?" placeholders by position, so the order of these AddWithValue calls must
        ' match the column order in the SQL text. Numbers are passed as strings, and If(x, "")
        ' sends an empty string in place of Nothing.
        cmd.Parameters.AddWithValue("?", CStr(mGEWHST.GWHid))
        cmd.Parameters.AddWithValue("?", CStr(mGEWHST.GWHprojektnr))
        cmd.Parameters.AddWithValue("?", If(mGEWHST.GWHbaulos, ""))
        cmd.Parameters.AddWithValue("?", If(mGEWHST.GWHgewgruppe, ""))
        cmd.Parameters.AddWithValue("?", If(mGEWHST.GWHgewerknr, ""))
        cmd.Parameters.AddWithValue("?", If(mGEWHST.GWHbezeichnung, ""))
        cmd.Parameters.AddWithValue("?", If(StrFld(mGEWHST.GWHbetrag), ""))
        cmd.Parameters.AddWithValue("?", If(mGEWHST.GWHgewgruppe2, ""))
        cmd.Parameters.AddWithValue("?", If(mGEWHST.GWHgewerknr2, ""))
        ' The update stamps today's date and gWinUser, ignoring the GWHaeda and GWHaeuser held in
        ' the object.
        cmd.Parameters.AddWithValue("?", CStr(Now.Date))
        cmd.Parameters.AddWithValue("?", If(gWinUser, ""))
        If OleCommand(cmd, "GEWHST") = False Then
            Return False
        End If

        ' korrektur in kostenstelle: alter Satz zurück, neuer Satz dazu
        If rGewHst IsNot Nothing Then Korr_KS(rGewHst, -1D)
        Korr_KS(mGEWHST, 1D)

        Return True
Upd_Fehler:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GEWHST")
        Return False
    End Function
    Public Function Insert_GEWHST(ByVal mGEWHST As GEWHST) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim InsSql As String
        Dim a As Boolean


        On Error GoTo Insert_Error

        Replace_Az(mGEWHST)

        InsSql = "INSERT INTO GEWHST (GWHid, " & _
                        "GWHprojektnr, " & _
                        "GWHbaulos, " & _
                        "GWHgewgruppe, " & _
                        "GWHgewerknr, " & _
                        "GWHbezeichnung, " & _
                        "GWHbetrag, " & _
                        "GWHgewgruppe2, " & _
                        "GWHgewerknr2, " & _
                        "GWHaeda, " & _
                        "GWHaeuser) " & _
                "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        cmd = New OleDb.OleDbCommand(InsSql, GCON.syKonstanten.gCnn)
        cmd.Parameters.AddWithValue("?", CStr(mGEWHST.GWHid))
        cmd.Parameters.AddWithValue("?", CStr(mGEWHST.GWHprojektnr))
        cmd.Parameters.AddWithValue("?", If(mGEWHST.GWHbaulos, ""))
        cmd.Parameters.AddWithValue("?", If(mGEWHST.GWHgewgruppe, ""))
        cmd.Parameters.AddWithValue("?", If(mGEWHST.GWHgewerknr, ""))
        cmd.Parameters.AddWithValue("?", If(mGEWHST.GWHbezeichnung, ""))
        cmd.Parameters.AddWithValue("?", If(StrFld(mGEWHST.GWHbetrag), ""))
        cmd.Parameters.AddWithValue("?", If(mGEWHST.GWHgewgruppe2, ""))
        cmd.Parameters.AddWithValue("?", If(mGEWHST.GWHgewerknr2, ""))
        ' Unlike the update, the insert stores the object's own GWHaeda and GWHaeuser.
        cmd.Parameters.AddWithValue("?", CStr(mGEWHST.GWHaeda))
        cmd.Parameters.AddWithValue("?", If(mGEWHST.GWHaeuser, ""))
        a = OleCommand(cmd, "GEWHST")
        If a = False Then
            Return False
        End If
        ' korrektur in kostenstelle
        Korr_KS(mGEWHST, 1D)
        Return True
Insert_Error:
        ' DupKeyError looks only at the error text. A duplicate key gets its own message, and both
        ' branches return False without touching the cost centres.
        If DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert GEWHST")
            Return False
        Else
            MsgBox("Fehler: " & CStr(Err.Number) & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert GEWHST")
            Return False
        End If

    End Function
    Public Function Read_GEWHST(ByVal nGWHid As Long) As GEWHST
        Dim mSql As String
        Dim rGEWHST As New GEWHST()
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        On Error GoTo Read_Err
        mSql = "SELECT * FROM GEWHST WHERE GWHid = " & CStr(nGWHid)
        cmd = New OleDb.OleDbCommand(mSql, GCON.syKonstanten.gCnn)
        dr = cmd.ExecuteReader()
        ' Only the first matching row is used. With no row the result is Nothing, and a read error
        ' also returns Nothing after the message box.
        dr.Read()
        If dr.HasRows Then
            rGEWHST.GWHid = CheckDBNull(dr("GWHid"), enumObjectType.VTlong)
            rGEWHST.GWHprojektnr = CheckDBNull(dr("GWHprojektnr"), enumObjectType.VTlong)
            rGEWHST.GWHbaulos = CheckDBNull(dr("GWHbaulos"), enumObjectType.VTstring)
            rGEWHST.GWHgewgruppe = CheckDBNull(dr("GWHgewgruppe"), enumObjectType.VTstring)
            rGEWHST.GWHgewerknr = CheckDBNull(dr("GWHgewerknr"), enumObjectType.VTstring)
            rGEWHST.GWHbezeichnung = CheckDBNull(dr("GWHbezeichnung"), enumObjectType.VTstring)
            rGEWHST.GWHbetrag = CheckDBNull(dr("GWHbetrag"), enumObjectType.VTdec)
            rGEWHST.GWHgewgruppe2 = CheckDBNull(dr("GWHgewgruppe2"), enumObjectType.VTstring)
            rGEWHST.GWHgewerknr2 = CheckDBNull(dr("GWHgewerknr2"), enumObjectType.VTstring)
            rGEWHST.GWHaeda = CheckDBNull(dr("GWHaeda"), enumObjectType.VTdate)
            rGEWHST.GWHaeuser = CheckDBNull(dr("GWHaeuser"), enumObjectType.VTstring)

        Else
            rGEWHST = Nothing
        End If
        dr.Close()
        Return rGEWHST
Read_Err:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_GEWHST")
        Return Nothing
    End Function

    ''' <summary>
    ''' Only the four text fields shown are changed; GWHgewgruppe2 and GWHgewerknr2 keep any double
    ''' quotes. The parameter is typed Object, so these property accesses bind late.
    ''' </summary>
    Private Function Replace_Az(ByVal mGEWHST As Object) As GEWHST
        ' ersetzt in carakterfeldern " durch '
        mGEWHST.GWHbaulos = Replace(mGEWHST.GWHbaulos, Chr(34), "'")
        mGEWHST.GWHgewgruppe = Replace(mGEWHST.GWHgewgruppe, Chr(34), "'")
        mGEWHST.GWHgewerknr = Replace(mGEWHST.GWHgewerknr, Chr(34), "'")
        mGEWHST.GWHbezeichnung = Replace(mGEWHST.GWHbezeichnung, Chr(34), "'")

        Replace_Az = mGEWHST
    End Function
    Private Function Runden(ByVal nWert As Double) As Double
        ' falls CHF wird dan auf nächsten 0,05 gerundet
        If GCON.syKonstanten.gPJwcd <> "CHF" Then
            Runden = nWert
        Else
            ' Rounds to 0.05 by scaling by 20: 12.37 gives 247.4, which rounds to 247 and becomes
            ' 12.35; 12.38 gives 247.6, which becomes 248 and then 12.40. Any other currency
            ' returns the value unchanged.
            Runden = MathRound(nWert * 20, 0) / 20
        End If
    End Function
    ''' <summary>
    ''' The factor is +1 to book the amount and -1 to reverse it.
    ''' </summary>
    Private Sub Korr_KS(ByVal pGEWHST As GEWHST, ByVal nFaktor As Decimal)
        ' korrigiert die Kostenstellen der Gewerke um nFaktor * Betrag
        Dim rGEW As GEWERKE
        rGEW = New GEWERKE()
        rGEW = rGEW.Read_GEWERKE(pGEWHST.GWHprojektnr, pGEWHST.GWHbaulos, pGEWHST.GWHgewgruppe, pGEWHST.GWHgewerknr)
        If rGEW IsNot Nothing Then
            ' The first Gewerk is found by project, Baulos, GWHgewgruppe and GWHgewerknr. With
            ' GWHbetrag 100, factor 1, a net of 1000 and GEWustproz 19, the net becomes 1100, the
            ' tax 209 and the gross 1309. Tax is always recomputed from the new net, not adjusted
            ' by a difference.
            rGEW.GEWks_netto = rGEW.GEWks_netto + nFaktor * pGEWHST.GWHbetrag
            rGEW.GEWks_ust = Runden(rGEW.GEWks_netto * rGEW.GEWustproz / 100)
            rGEW.GEWks_brutto = rGEW.GEWks_netto + rGEW.GEWks_ust
            ' Both update methods are called with the same recomputed record.
            rGEW.Update_GEWERKE_KS(rGEW)
            rGEW.Update_GEWERKE_PRA(rGEW)
        End If
        ' A Nothing string also compares equal to "" here, so the second Gewerk is skipped when
        ' GWHgewgruppe2 is either Nothing or empty.
        If pGEWHST.GWHgewgruppe2 <> "" Then
            rGEW = New GEWERKE()
            rGEW = rGEW.Read_GEWERKE(pGEWHST.GWHprojektnr, pGEWHST.GWHbaulos, pGEWHST.GWHgewgruppe2, pGEWHST.GWHgewerknr2)
            If rGEW IsNot Nothing Then
                ' The second Gewerk, in the same project and Baulos, gets the opposite sign, so
                ' the amount moves from it to the first. In the example above its net falls by
                ' 100.
                rGEW.GEWks_netto = rGEW.GEWks_netto - nFaktor * pGEWHST.GWHbetrag
                rGEW.GEWks_ust = Runden(rGEW.GEWks_netto * rGEW.GEWustproz / 100)
                rGEW.GEWks_brutto = rGEW.GEWks_netto + rGEW.GEWks_ust
                rGEW.Update_GEWERKE_KS(rGEW)
                rGEW.Update_GEWERKE_PRA(rGEW)
            End If
        End If
    End Sub

    Public Property GWHid() As Long
        Get
            Return mGWHid
        End Get
        Set(ByVal value As Long)
            mGWHid = value
        End Set
    End Property

    Public Property GWHprojektnr() As Long
        Get
            Return mGWHprojektnr
        End Get
        Set(ByVal value As Long)
            mGWHprojektnr = value
        End Set
    End Property

    Public Property GWHbaulos() As String
        Get
            Return mGWHbaulos
        End Get
        Set(ByVal value As String)
            mGWHbaulos = value
        End Set
    End Property

    Public Property GWHgewgruppe() As String
        Get
            Return mGWHgewgruppe
        End Get
        Set(ByVal value As String)
            mGWHgewgruppe = value
        End Set
    End Property

    Public Property GWHgewerknr() As String
        Get
            Return mGWHgewerknr
        End Get
        Set(ByVal value As String)
            mGWHgewerknr = value
        End Set
    End Property

    Public Property GWHbezeichnung() As String
        Get
            Return mGWHbezeichnung
        End Get
        Set(ByVal value As String)
            mGWHbezeichnung = value
        End Set
    End Property

    Public Property GWHbetrag() As Decimal
        Get
            Return mGWHbetrag
        End Get
        Set(ByVal value As Decimal)
            mGWHbetrag = value
        End Set
    End Property

    Public Property GWHgewgruppe2() As String
        Get
            Return mGWHgewgruppe2
        End Get
        Set(ByVal value As String)
            mGWHgewgruppe2 = value
        End Set
    End Property

    Public Property GWHgewerknr2() As String
        Get
            Return mGWHgewerknr2
        End Get
        Set(ByVal value As String)
            mGWHgewerknr2 = value
        End Set
    End Property

    Public Property GWHaeda() As Date
        Get
            Return mGWHaeda
        End Get
        Set(ByVal value As Date)
            mGWHaeda = value
        End Set
    End Property

    Public Property GWHaeuser() As String
        Get
            Return mGWHaeuser
        End Get
        Set(ByVal value As String)
            mGWHaeuser = value
        End Set
    End Property

    Dim m_GEWbezeichnung As String
    Public Property _GEWbezeichnung As String
        Get
            Return m_GEWbezeichnung
        End Get
        Set(value As String)
            m_GEWbezeichnung = value
        End Set
    End Property
End Class
