' Holds one row of the GEWERKE table in memory and reads, inserts, updates and deletes that row
' through the shared OleDb connection gCnn. Rows are found by project number, GEWbaulos,
' GEWgewgruppe and GEWgewerknr, and some statements also match GEWgewgruppeU. The project number
' and the amounts are concatenated into the SQL text; the string columns go in as positional ?
' parameters. Update_GEWERKE and Update_GEWERKE_PRA derive the A triple (GEWpr_nettoA, GEWpr_ustA,
' GEWpr_bruttoA) from the other amount triples, the flags, PARKM8.x4, PARKM2.x6 and _WVvorhanden,
' which Read_GEWERKE fills from WVERTRAG. Insert_GEWERKE calls Update_GEWERKE_PRA right after
' inserting. Errors become a MsgBox plus False or Nothing instead of an exception, except in
' Read_GEWERKE_VBK, which drops them without a message.
Imports System.Data.OleDb.OleDbCommand
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Each instance is both a data holder for one row and the object the database methods are called
''' on. None of those methods reads or writes the fields of the instance it is called on. They work
''' on the object passed in, or on a fresh instance they create, so even an empty instance can be
''' used to call them.
''' </summary>
Public Class GEWERKE

#Region "Klassendimensionierung GEWERKE"
    ''' <summary>
    ''' First key column. Every statement concatenates it into the SQL text instead of binding it as
    ''' a parameter, so it is always compared as a number.
    ''' </summary>
    Private mGEWprojektnr As Long
    ''' <summary>
    ''' GEWbaulos, GEWgewgruppe and GEWgewerknr are the string key columns used in every WHERE
    ''' clause here. When bound, Nothing is replaced by an empty string, so Nothing and "" address
    ''' the same row.
    ''' </summary>
    Private mGEWbaulos As String
    Private mGEWgewgruppe As String
    Private mGEWgewerknr As String
    Private mGEWgwvorlage As String
    Private mGEWnummer As String
    ''' <summary>
    ''' Delete_GEWERKE and Update_GEWERKE_date, _FST, _VP, _FB and _Berechnung add this column to
    ''' the WHERE clause. Update_GEWERKE, _ZA, _PRA, _KS, the reads and GetF_GEWbezeichnung do not,
    ''' so those reach every row that shares the other key columns.
    ''' </summary>
    Private mGEWgewgruppeU As String
    Private mGEWart As String
    Private mGEWbezeichnung As String
    ''' <summary>
    ''' Update_GEWERKE_Berechnung writes GEWwert together with GEWberechnung and touches nothing
    ''' else.
    ''' </summary>
    Private mGEWwert As Decimal
    Private mGEWberechnung As String
    Private mGEWustproz As Decimal
    ''' <summary>
    ''' The amounts come as netto, ust and brutto triples per prefix (ka, ks, vs, pr, re, za, ps,
    ''' vp, fb, nt). The A-value rules compare only the netto member and then copy the whole triple,
    ''' so the three members of a prefix have to stay consistent with each other.
    ''' </summary>
    Private mGEWka_netto As Decimal
    Private mGEWks_netto As Decimal
    Private mGEWvs_netto As Decimal
    Private mGEWpr_netto As Decimal
    Private mGEWre_netto As Decimal
    Private mGEWza_netto As Decimal
    Private mGEWka_ust As Decimal
    Private mGEWks_ust As Decimal
    Private mGEWvs_ust As Decimal
    Private mGEWpr_ust As Decimal
    Private mGEWre_ust As Decimal
    Private mGEWza_ust As Decimal
    ''' <summary>
    ''' The brutto members are compared nowhere; they only travel with their netto member when a
    ''' triple is copied into the A triple.
    ''' </summary>
    Private mGEWka_brutto As Decimal
    Private mGEWks_brutto As Decimal
    Private mGEWvs_brutto As Decimal
    Private mGEWpr_brutto As Decimal
    Private mGEWre_brutto As Decimal
    Private mGEWza_brutto As Decimal
    Private mGEWbemerkung As String
    ''' <summary>
    ''' Written as CStr between gAZ in the insert and in Update_GEWERKE; no other update touches it.
    ''' </summary>
    Private mGEWstoreid As Long
    Private mGEWkostenart As String
    ''' <summary>
    ''' Stored as Boolean but exposed as Integer, so the property reads as -1 for True and 0 for
    ''' False. The tests "= True" in the A rules rely on True converting to -1.
    ''' </summary>
    Private mGEWkzvergeben As Boolean
    Private mGEWkzabgerechnet As Boolean
    Private mGEWaufschlag As Decimal
    Private mGEWsolldb As Decimal
    ''' <summary>
    ''' Update_GEWERKE clears the ps triple when ka_netto and ks_netto are both 0.
    ''' Update_GEWERKE_PRA does not apply that step.
    ''' </summary>
    Private mGEWps_netto As Decimal
    Private mGEWps_ust As Decimal
    Private mGEWps_brutto As Decimal
    ''' <summary>
    ''' GEWfstdate and GEWfstproz are written on their own by Update_GEWERKE_FST, and also in full
    ''' by Update_GEWERKE and the insert.
    ''' </summary>
    Private mGEWfstdate As Date
    Private mGEWfstproz As Decimal
    Private mGEWvp_netto As Decimal
    Private mGEWvp_ust As Decimal
    Private mGEWvp_brutto As Decimal
    ''' <summary>
    ''' Under PARKM2.x6 = "F" the fb triple bounds the A triple in the direction of the ks sign.
    ''' Update_GEWERKE_FB writes this triple by itself.
    ''' </summary>
    Private mGEWfb_netto As Decimal
    Private mGEWfb_ust As Decimal
    Private mGEWfb_brutto As Decimal
    ''' <summary>
    ''' The nt triple is only read and stored; no rule here looks at it.
    ''' </summary>
    Private mGEWnt_netto As Decimal
    Private mGEWnt_ust As Decimal
    Private mGEWnt_brutto As Decimal
    ''' <summary>
    ''' The A triple is derived. Update_GEWERKE and Update_GEWERKE_PRA overwrite whatever the caller
    ''' put here before saving, and store the result back into the passed object.
    ''' </summary>
    Private mGEWpr_nettoA As Decimal
    Private mGEWpr_ustA As Decimal
    Private mGEWpr_bruttoA As Decimal
    ''' <summary>
    ''' GEWintern and GEWangebot are further Boolean fields behind Integer properties. They are
    ''' written as bare CStr values (-1 or 0) without gAZ.
    ''' </summary>
    Private mGEWintern As Boolean
    Private mGEWkonto As String
    Private mGEWkostSt As String
    Private mGEWkostTr As String
    Private mGEWangebot As Boolean
    ''' <summary>
    ''' Insert_GEWERKE and Update_GEWERKE turn anything other than "*" into a single space before
    ''' saving, so the stored value is "*" or " ".
    ''' </summary>
    Private mGEWloek As String
    ''' <summary>
    ''' Update_GEWERKE passes the stored and the supplied change date to CheckAEDA before writing.
    ''' Under *AUTOJOB the stored date and user are written back unchanged.
    ''' </summary>
    Private mGEWaeda As Date
    Private mGEWaeuser As String
    Private mGEWerda As Date
    Private mGEWeruser As String
    ''' <summary>
    ''' Neither the m_PJ fields nor m_GFSfstproz, m_Docs, mGEWgr, mGEWgw, m_History or m_Unternehmer
    ''' is filled or saved by any SQL in this class. They hold whatever the caller assigns.
    ''' </summary>
    Private m_PJname As String
    Private m_PJland As String
    Private m_PJkurzzeichen As String
    Private m_PJbereich As String
    Private m_PJprojektstatus As String
    Private m_PJfertigdat As Date
    Private m_PJgrundflaeche As Decimal
    Private m_PJbebauteflaeche As Decimal
    Private m_PJgrundflaechenetto As Decimal
    Private m_PJbrugeschfl As Decimal
    Private m_PJbrugeschflUG As Decimal
    Private m_PJbaunutzungsziffer As Decimal
    Private m_PJbaumassezahl As Decimal
    Private m_PJkubatur As Decimal
    Private m_GFSfstproz As Decimal
    Private m_Docs As Long
    Private mGEWgr As String
    Private mGEWgw As String
    Private m_History As String
    ''' <summary>
    ''' When set, GEWkzprks overrides every earlier A rule and copies the ka triple into the A
    ''' triple. Read_GEWERKE loads it; Read_GEWERKE_VBK does not.
    ''' </summary>
    Private mGEWkzprks As Boolean
    ''' <summary>
    ''' Of the methods here, only Read_GEWERKE fills this field, from the WVERTRAG subquery. Each
    ''' A-value rule that depends on it tests &gt; 0, so an object not read through Read_GEWERKE
    ''' keeps 0 unless the caller sets it.
    ''' </summary>
    Private m_WVvorhanden As Long
    Private m_Unternehmer As String

#End Region

#Region "Deklaration des Namespaces GEWERKE"
    Property GEWprojektnr() As Long
        Get
            Return mGEWprojektnr
        End Get
        Set(value As Long)
            mGEWprojektnr = value
        End Set
    End Property
    Property GEWbaulos() As String
        Get
            Return mGEWbaulos
        End Get
        Set(value As String)
            mGEWbaulos = value
        End Set
    End Property
    Property GEWgewgruppe() As String
        Get
            Return mGEWgewgruppe
        End Get
        Set(value As String)
            mGEWgewgruppe = value
        End Set
    End Property
    Property GEWgewerknr() As String
        Get
            Return mGEWgewerknr
        End Get
        Set(value As String)
            mGEWgewerknr = value
        End Set
    End Property
    Property GEWgwvorlage() As String
        Get
            Return mGEWgwvorlage
        End Get
        Set(value As String)
            mGEWgwvorlage = value
        End Set
    End Property
    Public Property GEWnummer() As String
        Get
            Return mGEWnummer
        End Get
        Set(ByVal value As String)
            mGEWnummer = value
        End Set
    End Property
    Public Property GEWbezeichnung() As String
        Get
            Return mGEWbezeichnung
        End Get
        Set(ByVal value As String)
            mGEWbezeichnung = value
        End Set
    End Property
    Public Property GEWgewgruppeU() As String
        Get
            Return mGEWgewgruppeU
        End Get
        Set(ByVal value As String)
            mGEWgewgruppeU = value
        End Set
    End Property
    Property GEWart() As String
        Get
            Return mGEWart
        End Get
        Set(value As String)
            mGEWart = value
        End Set
    End Property
    Property GEWwert() As Decimal
        Get
            Return mGEWwert
        End Get
        Set(value As Decimal)
            mGEWwert = value
        End Set
    End Property
    Property GEWberechnung() As String
        Get
            Return mGEWberechnung
        End Get
        Set(value As String)
            mGEWberechnung = value
        End Set
    End Property
    Property GEWustproz() As Decimal
        Get
            Return mGEWustproz
        End Get
        Set(value As Decimal)
            mGEWustproz = value
        End Set
    End Property
    Property GEWka_netto() As Decimal
        Get
            Return mGEWka_netto
        End Get
        Set(value As Decimal)
            mGEWka_netto = value
        End Set
    End Property
    Property GEWks_netto() As Decimal
        Get
            Return mGEWks_netto
        End Get
        Set(value As Decimal)
            mGEWks_netto = value
        End Set
    End Property
    Property GEWvs_netto() As Decimal
        Get
            Return mGEWvs_netto
        End Get
        Set(value As Decimal)
            mGEWvs_netto = value
        End Set
    End Property
    Property GEWpr_netto() As Decimal
        Get
            Return mGEWpr_netto
        End Get
        Set(value As Decimal)
            mGEWpr_netto = value
        End Set
    End Property
    Property GEWre_netto() As Decimal
        Get
            Return mGEWre_netto
        End Get
        Set(value As Decimal)
            mGEWre_netto = value
        End Set
    End Property
    Property GEWza_netto() As Decimal
        Get
            Return mGEWza_netto
        End Get
        Set(value As Decimal)
            mGEWza_netto = value
        End Set
    End Property
    Property GEWka_ust() As Decimal
        Get
            Return mGEWka_ust
        End Get
        Set(value As Decimal)
            mGEWka_ust = value
        End Set
    End Property
    Property GEWks_ust() As Decimal
        Get
            Return mGEWks_ust
        End Get
        Set(value As Decimal)
            mGEWks_ust = value
        End Set
    End Property
    Property GEWvs_ust() As Decimal
        Get
            Return mGEWvs_ust
        End Get
        Set(value As Decimal)
            mGEWvs_ust = value
        End Set
    End Property
    Property GEWpr_ust() As Decimal
        Get
            Return mGEWpr_ust
        End Get
        Set(value As Decimal)
            mGEWpr_ust = value
        End Set
    End Property
    Property GEWre_ust() As Decimal
        Get
            Return mGEWre_ust
        End Get
        Set(value As Decimal)
            mGEWre_ust = value
        End Set
    End Property
    Property GEWza_ust() As Decimal
        Get
            Return mGEWza_ust
        End Get
        Set(value As Decimal)
            mGEWza_ust = value
        End Set
    End Property
    Property GEWka_brutto() As Decimal
        Get
            Return mGEWka_brutto
        End Get
        Set(value As Decimal)
            mGEWka_brutto = value
        End Set
    End Property
    Property GEWks_brutto() As Decimal
        Get
            Return mGEWks_brutto
        End Get
        Set(value As Decimal)
            mGEWks_brutto = value
        End Set
    End Property
    Property GEWvs_brutto() As Decimal
        Get
            Return mGEWvs_brutto
        End Get
        Set(value As Decimal)
            mGEWvs_brutto = value
        End Set
    End Property
    Property GEWpr_brutto() As Decimal
        Get
            Return mGEWpr_brutto
        End Get
        Set(value As Decimal)
            mGEWpr_brutto = value
        End Set
    End Property
    Property GEWre_brutto() As Decimal
        Get
            Return mGEWre_brutto
        End Get
        Set(value As Decimal)
            mGEWre_brutto = value
        End Set
    End Property
    Property GEWza_brutto() As Decimal
        Get
            Return mGEWza_brutto
        End Get
        Set(value As Decimal)
            mGEWza_brutto = value
        End Set
    End Property
    Property GEWbemerkung() As String
        Get
            Return mGEWbemerkung
        End Get
        Set(value As String)
            mGEWbemerkung = value
        End Set
    End Property
    Property GEWstoreid() As Long
        Get
            Return mGEWstoreid
        End Get
        Set(value As Long)
            mGEWstoreid = value
        End Set
    End Property
    Property GEWkostenart() As String
        Get
            Return mGEWkostenart
        End Get
        Set(value As String)
            mGEWkostenart = value
        End Set
    End Property
    ''' <summary>
    ''' Integer view of a Boolean field. Assigning 5 stores True, which reads back as -1, and CStr
    ''' of it gives "-1" in the SQL text. Assigning 0 gives False and "0".
    ''' </summary>
    Public Property GEWkzvergeben() As Integer
        Get
            Return mGEWkzvergeben
        End Get
        Set(ByVal Value As Integer)
            mGEWkzvergeben = Value
        End Set
    End Property
    ''' <summary>
    ''' Same Boolean-as-Integer conversion as GEWkzvergeben. When it reads -1, the A rules copy the
    ''' re triple before applying the fb or za bound.
    ''' </summary>
    Public Property GEWkzabgerechnet() As Integer
        Get
            Return mGEWkzabgerechnet
        End Get
        Set(ByVal Value As Integer)
            mGEWkzabgerechnet = Value
        End Set
    End Property
    Property GEWaufschlag() As Decimal
        Get
            Return mGEWaufschlag
        End Get
        Set(value As Decimal)
            mGEWaufschlag = value
        End Set
    End Property
    Property GEWsolldb() As Decimal
        Get
            Return mGEWsolldb
        End Get
        Set(value As Decimal)
            mGEWsolldb = value
        End Set
    End Property
    Property GEWps_netto() As Decimal
        Get
            Return mGEWps_netto
        End Get
        Set(value As Decimal)
            mGEWps_netto = value
        End Set
    End Property
    Property GEWps_ust() As Decimal
        Get
            Return mGEWps_ust
        End Get
        Set(value As Decimal)
            mGEWps_ust = value
        End Set
    End Property
    Property GEWps_brutto() As Decimal
        Get
            Return mGEWps_brutto
        End Get
        Set(value As Decimal)
            mGEWps_brutto = value
        End Set
    End Property
    Public Property GEWfstdate() As Date
        Get
            Return mGEWfstdate
        End Get
        Set(ByVal value As Date)
            mGEWfstdate = value
        End Set
    End Property
    Property GEWfstproz() As Decimal
        Get
            Return mGEWfstproz
        End Get
        Set(value As Decimal)
            mGEWfstproz = value
        End Set
    End Property
    Public Property GEWvp_netto() As Decimal
        Get
            Return mGEWvp_netto
        End Get
        Set(ByVal value As Decimal)
            mGEWvp_netto = value
        End Set
    End Property
    Public Property GEWvp_ust() As Decimal
        Get
            Return mGEWvp_ust
        End Get
        Set(ByVal value As Decimal)
            mGEWvp_ust = value
        End Set
    End Property
    Property GEWvp_brutto() As Decimal
        Get
            Return mGEWvp_brutto
        End Get
        Set(value As Decimal)
            mGEWvp_brutto = value
        End Set
    End Property
    Property GEWfb_netto() As Decimal
        Get
            Return mGEWfb_netto
        End Get
        Set(value As Decimal)
            mGEWfb_netto = value
        End Set
    End Property
    Property GEWfb_ust() As Decimal
        Get
            Return mGEWfb_ust
        End Get
        Set(value As Decimal)
            mGEWfb_ust = value
        End Set
    End Property
    Property GEWfb_brutto() As Decimal
        Get
            Return mGEWfb_brutto
        End Get
        Set(value As Decimal)
            mGEWfb_brutto = value
        End Set
    End Property
    Property GEWnt_netto() As Decimal
        Get
            Return mGEWnt_netto
        End Get
        Set(value As Decimal)
            mGEWnt_netto = value
        End Set
    End Property
    Property GEWnt_ust() As Decimal
        Get
            Return mGEWnt_ust
        End Get
        Set(value As Decimal)
            mGEWnt_ust = value
        End Set
    End Property
    ''' <summary>
    ''' The field behind this property is Decimal while the property is String, so every get
    ''' converts the amount to text and every set converts the text back to Decimal.
    ''' </summary>
    Property GEWnt_brutto() As String
        Get
            Return mGEWnt_brutto
        End Get
        Set(value As String)
            mGEWnt_brutto = value
        End Set
    End Property
    Property GEWpr_nettoA() As Decimal
        Get
            Return mGEWpr_nettoA
        End Get
        Set(value As Decimal)
            mGEWpr_nettoA = value
        End Set
    End Property
    Property GEWpr_ustA() As Decimal
        Get
            Return mGEWpr_ustA
        End Get
        Set(value As Decimal)
            mGEWpr_ustA = value
        End Set
    End Property
    ''' <summary>
    ''' Same String-over-Decimal conversion as GEWnt_brutto. The A rules assign Decimal brutto
    ''' values through it, and the insert and updates pass it to StrFld.
    ''' </summary>
    Property GEWpr_bruttoA() As String
        Get
            Return mGEWpr_bruttoA
        End Get
        Set(value As String)
            mGEWpr_bruttoA = value
        End Set
    End Property
    ''' <summary>
    ''' Boolean stored as -1 or 0 through an Integer view, like GEWkzvergeben.
    ''' </summary>
    Public Property GEWintern() As Integer
        Get
            Return mGEWintern
        End Get
        Set(ByVal Value As Integer)
            mGEWintern = Value
        End Set
    End Property
    Property GEWkonto() As String
        Get
            Return mGEWkonto
        End Get
        Set(value As String)
            mGEWkonto = value
        End Set
    End Property
    Property GEWkostSt() As String
        Get
            Return mGEWkostSt
        End Get
        Set(value As String)
            mGEWkostSt = value
        End Set
    End Property
    Property GEWkostTr() As String
        Get
            Return mGEWkostTr
        End Get
        Set(value As String)
            mGEWkostTr = value
        End Set
    End Property
    ''' <summary>
    ''' Boolean stored as -1 or 0 through an Integer view, like GEWkzvergeben.
    ''' </summary>
    Property GEWangebot() As Integer
        Get
            Return mGEWangebot
        End Get
        Set(value As Integer)
            mGEWangebot = value
        End Set
    End Property
    Property GEWloek() As String
        Get
            Return mGEWloek
        End Get
        Set(value As String)
            mGEWloek = value
        End Set
    End Property
    ''' <summary>
    ''' Read_GEWERKE fills it from the row. Update_GEWERKE hands it to CheckAEDA to compare it with
    ''' the value stored at the time of the update.
    ''' </summary>
    Property GEWaeda() As Date
        Get
            Return mGEWaeda
        End Get
        Set(value As Date)
            mGEWaeda = value
        End Set
    End Property
    Public Property GEWaeuser() As String
        Get
            Return mGEWaeuser
        End Get
        Set(ByVal value As String)
            mGEWaeuser = value
        End Set
    End Property
    Property GEWerda() As Date
        Get
            Return mGEWerda
        End Get
        Set(value As Date)
            mGEWerda = value
        End Set
    End Property
    Property GEWeruser() As String
        Get
            Return mGEWeruser
        End Get
        Set(value As String)
            mGEWeruser = value
        End Set
    End Property
    Public Property _PJname() As String
        Get
            Return m_PJname
        End Get
        Set(ByVal value As String)
            m_PJname = value
        End Set
    End Property
    Public Property _PJland() As String
        Get
            Return m_PJland
        End Get
        Set(ByVal value As String)
            m_PJland = value
        End Set
    End Property
    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal value As String)
            m_PJkurzzeichen = value
        End Set
    End Property
    Public Property _PJbereich() As String
        Get
            Return m_PJbereich
        End Get
        Set(ByVal value As String)
            m_PJbereich = value
        End Set
    End Property
    Public Property _PJprojektstatus() As String
        Get
            Return m_PJprojektstatus
        End Get
        Set(ByVal value As String)
            m_PJprojektstatus = value
        End Set
    End Property
    Public Property _PJfertigdat() As Date
        Get
            Return m_PJfertigdat
        End Get
        Set(ByVal value As Date)
            m_PJfertigdat = value
        End Set
    End Property
    Public Property _PJgrundflaeche() As Decimal
        Get
            Return m_PJgrundflaeche
        End Get
        Set(ByVal value As Decimal)
            m_PJgrundflaeche = value
        End Set
    End Property
    Public Property _PJbebauteflaeche() As Decimal
        Get
            Return m_PJbebauteflaeche
        End Get
        Set(ByVal value As Decimal)
            m_PJbebauteflaeche = value
        End Set
    End Property
    Public Property _PJgrundflaechenetto() As Decimal
        Get
            Return m_PJgrundflaechenetto
        End Get
        Set(ByVal value As Decimal)
            m_PJgrundflaechenetto = value
        End Set
    End Property
    Public Property _PJbrugeschfl() As Decimal
        Get
            Return m_PJbrugeschfl
        End Get
        Set(ByVal value As Decimal)
            m_PJbrugeschfl = value
        End Set
    End Property
    Public Property _PJbrugeschflUG() As Decimal
        Get
            Return m_PJbrugeschflUG
        End Get
        Set(ByVal value As Decimal)
            m_PJbrugeschflUG = value
        End Set
    End Property
    Public Property _PJbaunutzungsziffer() As Decimal
        Get
            Return m_PJbaunutzungsziffer
        End Get
        Set(ByVal value As Decimal)
            m_PJbaunutzungsziffer = value
        End Set
    End Property
    Public Property _PJbaumassezahl() As Decimal
        Get
            Return m_PJbaumassezahl
        End Get
        Set(ByVal value As Decimal)
            m_PJbaumassezahl = value
        End Set
    End Property
    Public Property _PJkubatur() As Decimal
        Get
            Return m_PJkubatur
        End Get
        Set(ByVal value As Decimal)
            m_PJkubatur = value
        End Set
    End Property
    Public Property _GFSfstproz() As Decimal
        Get
            Return m_GFSfstproz
        End Get
        Set(ByVal value As Decimal)
            m_GFSfstproz = value
        End Set
    End Property
    Public Property _Docs() As Long
        Get
            Return m_Docs
        End Get
        Set(ByVal value As Long)
            m_Docs = value
        End Set
    End Property
    Public Property GEWgr() As String
        Get
            Return mGEWgr
        End Get
        Set(ByVal value As String)
            mGEWgr = value
        End Set
    End Property
    Public Property GEWgw() As String
        Get
            Return mGEWgw
        End Get
        Set(ByVal value As String)
            mGEWgw = value
        End Set
    End Property
    Public Property _History() As String
        Get
            Return m_History
        End Get
        Set(ByVal value As String)
            m_History = value
        End Set
    End Property
    ''' <summary>
    ''' When this reads -1 (True), both A derivations end by copying the ka triple.
    ''' Update_GEWERKE_PRA also writes this flag.
    ''' </summary>
    Public Property GEWkzprks() As Integer
        Get
            Return mGEWkzprks
        End Get
        Set(ByVal value As Integer)
            mGEWkzprks = value
        End Set
    End Property
    ''' <summary>
    ''' 1 when Read_GEWERKE found a matching WVERTRAG row; otherwise whatever CheckDBNull returns
    ''' for NULL.
    ''' </summary>
    Public Property _WVvorhanden() As Long
        Get
            Return m_WVvorhanden
        End Get
        Set(ByVal value As Long)
            m_WVvorhanden = value
        End Set
    End Property

    Public Property _Unternehmer() As String
        Get
            Return m_Unternehmer
        End Get
        Set(ByVal value As String)
            m_Unternehmer = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Deletes the rows matching all five key columns, including GEWgewgruppeU. The parameter has
    ''' no type, so every property access on it is late bound.
    ''' </summary>
    Function Delete_GEWERKE(mGEWERKE) As Boolean
        ' Any runtime error jumps to errohandle, which shows the error number and text and returns
        ' False.
        On Error GoTo errohandle

        Dim strSQL As String
        ' The project number is concatenated, and the four ? placeholders are filled strictly by
        ' the position of the added parameters. OleDb ignores the names, so the add order below
        ' must match the order of the placeholders.
        strSQL = "DELETE FROM GEWERKE WHERE GEWprojektnr = " & mGEWERKE.GEWprojektnr & " AND GEWbaulos = ?" &
            " AND GEWgewgruppe = ?" &
            " AND GEWgewgruppeU = ?" &
            " AND GEWgewerknr = ?"
            Dim xCommand As New OleDb.OleDbCommand(strSQL, gCnn)
            ' If(x, "") turns a Nothing key into an empty string before binding.
            xCommand.Parameters.AddWithValue("@GEWbaulos", If(mGEWERKE.GEWbaulos, ""))
            xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(mGEWERKE.GEWgewgruppe, ""))
            xCommand.Parameters.AddWithValue("@GEWgewgruppeU", If(mGEWERKE.GEWgewgruppeU, ""))
            xCommand.Parameters.AddWithValue("@GEWgewerknr", If(mGEWERKE.GEWgewerknr, ""))
            ' OleCommand runs the command; a False result from it ends the method with False and
            ' no message from here.
            If Not (OleCommand(xCommand, "GEWERKE")) Then Return False
            Delete_GEWERKE = True
            Exit Function

' Reached only through On Error. A failed OleCommand call returns earlier without coming here.
errohandle:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_GEWERKE")
        Return False
    End Function

    ''' <summary>
    ''' Saves every column of the passed object after a change-date check, normalising and deriving
    ''' the A triple first. The passed object is changed in place.
    ''' </summary>
    Function Update_GEWERKE(mGEWERKE As GEWERKE) As Boolean
        Dim objRead As New GEWERKE
        On Error GoTo errohandle
        ' Rereads the stored row with the three-column key. If no row exists, Read_GEWERKE returns
        ' Nothing, the access to objRead.mGEWaeda on the next line raises an error, and errohandle
        ' returns False.
        objRead = objRead.Read_GEWERKE(mGEWERKE.GEWprojektnr, mGEWERKE.GEWbaulos, mGEWERKE.GEWgewgruppe, mGEWERKE.GEWgewerknr)
        ' When CheckAEDA rejects the stored and the supplied GEWaeda, nothing is written and the
        ' method returns False.
        If CheckAEDA(objRead.mGEWaeda, mGEWERKE.GEWaeda) = False Then Return False

        Dim nAEDA As Date
        Dim nAEUSER As String
        ' For the *AUTOJOB user the stored change date and user are kept, so batch runs leave the
        ' last manual change stamp in place. Any other user stamps Now and gWinUser.
        If gWinUser = "*AUTOJOB" Then
            nAEDA = objRead.GEWaeda
            nAEUSER = objRead.GEWaeuser
        Else
            nAEDA = Now
            nAEUSER = gWinUser
        End If

        ' Only "*" survives. Nothing, "" or "X" all become " ", because Nothing compares as an
        ' empty string.
        If mGEWERKE.GEWloek <> "*" Then mGEWERKE.GEWloek = " "

        ' Replace_Az changes the object's strings in place, turning each double quote into a
        ' single quote, before they are bound.
        Replace_Az(mGEWERKE)

        ' Example: ka_netto 0 and ks_netto 0 clear all three ps members even when ps_netto was
        ' 250.
        If mGEWERKE.GEWka_netto = 0 And mGEWERKE.GEWks_netto = 0 Then
            mGEWERKE.GEWps_netto = 0
            mGEWERKE.GEWps_ust = 0
            mGEWERKE.GEWps_brutto = 0
        End If

        ' Step one of the A derivation: start from the ks triple.
        mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWks_netto
        mGEWERKE.GEWpr_ustA = mGEWERKE.GEWks_ust
        mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWks_brutto

        'SchlussNetto ist da
        If mGEWERKE.GEWkzvergeben = True And mGEWERKE.GEWpr_netto <> 0 And PARKM8.x4 = "J" And mGEWERKE._WVvorhanden > 0 Then
            ' Reached only when the record is flagged as awarded, pr_netto is non-zero, PARKM8.x4
            ' is "J" and a WVERTRAG row exists. Example: ks_netto 100 and pr_netto 80 give A = 80
            ' here, and the next block keeps 80 because 80 >= 100 is false.
            mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWpr_netto
            mGEWERKE.GEWpr_ustA = mGEWERKE.GEWpr_ust
            mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWpr_brutto
        End If

        ' For a non-negative ks the larger value wins. Example: ks 100, pr 120, re 0 gives A =
        ' 120; with re 130, A becomes 130.
        If mGEWERKE.GEWks_netto >= 0 Then
            ' Uses >=, so pr_netto equal to ks_netto also switches to the pr triple.
            If mGEWERKE.GEWpr_netto >= mGEWERKE.GEWks_netto Then
                mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWpr_netto
                mGEWERKE.GEWpr_ustA = mGEWERKE.GEWpr_ust
                mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWpr_brutto
            End If
            ' Compares re with the A value chosen so far, not with ks. A zero re never replaces
            ' anything here.
            If mGEWERKE.GEWre_netto >= mGEWERKE.GEWpr_nettoA And mGEWERKE.GEWre_netto <> 0 Then
                mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWre_netto
                mGEWERKE.GEWpr_ustA = mGEWERKE.GEWre_ust
                mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWre_brutto
            End If
            ' Awarded, with vs and re both zero, "J" and a WVERTRAG row present, clears the A
            ' triple. The fallback further down may then refill it from re, which is zero in this
            ' case.
            If mGEWERKE.GEWkzvergeben = True And mGEWERKE.GEWvs_netto = 0 And mGEWERKE.GEWre_netto = 0 And PARKM8.x4 = "J" And mGEWERKE._WVvorhanden > 0 Then
                mGEWERKE.GEWpr_nettoA = 0
                mGEWERKE.GEWpr_ustA = 0
                mGEWERKE.GEWpr_bruttoA = 0
            End If

        End If
        ' Mirror of the non-negative branch: for a negative ks the smaller (more negative) value
        ' wins. Example: ks -50 and pr -80 give A = -80.
        If mGEWERKE.GEWks_netto < 0 Then
            ' Uses <=, so pr_netto equal to ks_netto also takes the pr triple.
            If mGEWERKE.GEWpr_netto <= mGEWERKE.GEWks_netto Then
                mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWpr_netto
                mGEWERKE.GEWpr_ustA = mGEWERKE.GEWpr_ust
                mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWpr_brutto
            End If
            ' re replaces the A value only when it is non-zero and not greater than A. Example: A
            ' -80 and re -90 give A = -90.
            If mGEWERKE.GEWre_netto <= mGEWERKE.GEWpr_nettoA And mGEWERKE.GEWre_netto <> 0 Then
                mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWre_netto
                mGEWERKE.GEWpr_ustA = mGEWERKE.GEWre_ust
                mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWre_brutto
            End If
        End If

        ' Repeats the zeroing rule after both sign branches, so it also applies when ks_netto is
        ' negative.
        If mGEWERKE.GEWkzvergeben = True And mGEWERKE.GEWvs_netto = 0 And mGEWERKE.GEWre_netto = 0 And PARKM8.x4 = "J" And mGEWERKE._WVvorhanden > 0 Then
            mGEWERKE.GEWpr_nettoA = 0
            mGEWERKE.GEWpr_ustA = 0
            mGEWERKE.GEWpr_bruttoA = 0
        End If


        ' PARKM2.x6 = "F" picks the fb triple as bound; any other value picks the za triple.
        If PARKM2.x6 = "F" Then    'Wenn PARKM2Fertigstellung
            'Fertigstellung
            If mGEWERKE.GEWkzabgerechnet = True Then
                ' A set GEWkzabgerechnet first replaces the A triple with the re triple, and the
                ' fb bound below may still raise it.
                mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWre_netto
                mGEWERKE.GEWpr_ustA = mGEWERKE.GEWre_ust
                mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWre_brutto
            End If

            ' The fb bound follows the sign of ks. Non-negative: A is lifted to fb when A <= fb,
            ' so A 120 with fb 150 becomes 150. Negative: A is moved to fb when A >= fb, so A -80
            ' with fb -100 becomes -100.
            If mGEWERKE.GEWks_netto >= 0 Then
                ' With fb_netto 0 and A 0 the condition holds and A stays 0, leaving it for the re
                ' fallback.
                If mGEWERKE.GEWpr_nettoA <= mGEWERKE.GEWfb_netto Then
                    mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWfb_netto
                    mGEWERKE.GEWpr_ustA = mGEWERKE.GEWfb_ust
                    mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWfb_brutto
                End If
            Else
                ' Negative ks branch: A -80 with fb 0 becomes 0 because -80 >= 0 is false only
                ' when fb is below A; here -80 >= 0 is false, so A stays -80.
                If mGEWERKE.GEWpr_nettoA >= mGEWERKE.GEWfb_netto Then
                    mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWfb_netto
                    mGEWERKE.GEWpr_ustA = mGEWERKE.GEWfb_ust
                    mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWfb_brutto
                End If
            End If
        Else
            'Ziel
            If mGEWERKE.GEWkzabgerechnet = True Then
                ' Same re override as in the fb path, applied before the za bound.
                mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWre_netto
                mGEWERKE.GEWpr_ustA = mGEWERKE.GEWre_ust
                mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWre_brutto
            End If

            ' The za triple bounds A in the same way as fb above. Example with ks >= 0: A 120 and
            ' za 90 keep 120, while za 150 lifts A to 150.
            If mGEWERKE.GEWks_netto >= 0 Then
                ' <= means an equal za also copies the za triple, which can change ust and brutto
                ' even though netto stays the same.
                If mGEWERKE.GEWpr_nettoA <= mGEWERKE.GEWza_netto Then 'crazy
                    mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWza_netto 'crazy
                    mGEWERKE.GEWpr_ustA = mGEWERKE.GEWza_ust 'crazy
                    mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWza_brutto 'crazy
                End If
            Else
                ' Negative ks: A -80 and za -100 give -100, while za -60 leaves -80.
                If mGEWERKE.GEWpr_nettoA >= mGEWERKE.GEWza_netto Then
                    mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWza_netto 'crazy
                    mGEWERKE.GEWpr_ustA = mGEWERKE.GEWza_ust 'crazy
                    mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWza_brutto 'crazy
                End If
            End If
        End If
        'so sicher ist sicher - wenn alles leer ist wird Berauf angezeigt
        If mGEWERKE.GEWpr_nettoA = 0 Then
            ' A zero A netto after all bounds falls back to the re triple, which may itself be
            ' zero.
            mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWre_netto
            mGEWERKE.GEWpr_ustA = mGEWERKE.GEWre_ust
            mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWre_brutto
        End If
        'Restkosten
        If mGEWERKE.GEWkzprks = True Then
            ' Applied last, so the ka triple replaces whatever the rules above produced whenever
            ' GEWkzprks is set.
            mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWka_netto
            mGEWERKE.GEWpr_ustA = mGEWERKE.GEWka_ust
            mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWka_brutto
        End If

        ' Builds the full UPDATE. Amounts go through StrFld between gAZ, flags are bare CStr
        ' values (-1 or 0), dates are CStr between gAZ, and each text column is a ? placeholder.
        ' GEWerda is written back from the object unchanged, and GEWaeda and GEWaeuser come from
        ' nAEDA and nAEUSER.
        Dim xUpdate As String
        xUpdate = "UPDATE GEWERKE set GEWprojektnr = " & gAZ & mGEWERKE.GEWprojektnr & gAZ & ", GEWbaulos = ?, " &
            "GEWgewgruppe = ?, " &
            "GEWgewerknr = ?, " &
            "GEWgwvorlage = ?, " &
            "GEWnummer = ?, " &
            "GEWgewgruppeU = ?, " &
            "GEWart = ?, " &
            "GEWbezeichnung = ?, " &
            "GEWwert = " & gAZ & StrFld(mGEWERKE.GEWwert) & gAZ & ", " &
            "GEWberechnung = ?, " &
            "GEWustproz = " & gAZ & StrFld(mGEWERKE.GEWustproz) & gAZ & ", " &
            "GEWka_netto = " & gAZ & StrFld(mGEWERKE.GEWka_netto) & gAZ & ", " &
            "GEWks_netto = " & gAZ & StrFld(mGEWERKE.GEWks_netto) & gAZ & ", " &
            "GEWvs_netto = " & gAZ & StrFld(mGEWERKE.GEWvs_netto) & gAZ & ", " &
            "GEWpr_netto = " & gAZ & StrFld(mGEWERKE.GEWpr_netto) & gAZ & ", " &
            "GEWre_netto = " & gAZ & StrFld(mGEWERKE.GEWre_netto) & gAZ & ", " &
            "GEWza_netto = " & gAZ & StrFld(mGEWERKE.GEWza_netto) & gAZ & ", " &
            "GEWka_ust = " & gAZ & StrFld(mGEWERKE.GEWka_ust) & gAZ & ", " &
            "GEWks_ust = " & gAZ & StrFld(mGEWERKE.GEWks_ust) & gAZ & ", " &
            "GEWvs_ust = " & gAZ & StrFld(mGEWERKE.GEWvs_ust) & gAZ & ", " &
            "GEWpr_ust = " & gAZ & StrFld(mGEWERKE.GEWpr_ust) & gAZ & ", " &
            "GEWre_ust = " & gAZ & StrFld(mGEWERKE.GEWre_ust) & gAZ & ", " &
            "GEWza_ust = " & gAZ & StrFld(mGEWERKE.GEWza_ust) & gAZ & ", " &
            "GEWka_brutto = " & gAZ & StrFld(mGEWERKE.GEWka_brutto) & gAZ & ", " &
            "GEWks_brutto = " & gAZ & StrFld(mGEWERKE.GEWks_brutto) & gAZ & ", " &
            "GEWvs_brutto = " & gAZ & StrFld(mGEWERKE.GEWvs_brutto) & gAZ & ", " &
            "GEWpr_brutto = " & gAZ & StrFld(mGEWERKE.GEWpr_brutto) & gAZ & ", " &
            "GEWre_brutto = " & gAZ & StrFld(mGEWERKE.GEWre_brutto) & gAZ & ", " &
            "GEWza_brutto = " & gAZ & StrFld(mGEWERKE.GEWza_brutto) & gAZ & ", " &
            "GEWbemerkung = ?, " &
            "GEWstoreid = " & gAZ & CStr(mGEWERKE.GEWstoreid) & gAZ & ", " &
            "GEWkostenart = ?, " &
            "GEWkzvergeben = " & CStr(mGEWERKE.GEWkzvergeben) & ", " &
            "GEWkzprks = " & CStr(mGEWERKE.GEWkzprks) & ", " &
            "GEWkzabgerechnet = " & CStr(mGEWERKE.GEWkzabgerechnet) & ", " &
            "GEWaufschlag = " & gAZ & StrFld(mGEWERKE.GEWaufschlag) & gAZ & ", " &
            "GEWsolldb = " & gAZ & StrFld(mGEWERKE.GEWsolldb) & gAZ & ", " &
            "GEWps_netto = " & gAZ & StrFld(mGEWERKE.GEWps_netto) & gAZ & ", " &
            "GEWps_ust = " & gAZ & StrFld(mGEWERKE.GEWps_ust) & gAZ & ", " &
            "GEWps_brutto = " & gAZ & StrFld(mGEWERKE.GEWps_brutto) & gAZ & ", " &
            "GEWfstdate = " & gAZ & CStr(mGEWERKE.GEWfstdate) & gAZ & ", " &
            "GEWfstproz = " & gAZ & StrFld(mGEWERKE.GEWfstproz) & gAZ & ", " &
            "GEWvp_netto = " & gAZ & StrFld(mGEWERKE.GEWvp_netto) & gAZ & ", " &
            "GEWvp_ust = " & gAZ & StrFld(mGEWERKE.GEWvp_ust) & gAZ & ", " &
            "GEWvp_brutto = " & gAZ & StrFld(mGEWERKE.GEWvp_brutto) & gAZ & ", " &
            "GEWfb_netto = " & gAZ & StrFld(mGEWERKE.GEWfb_netto) & gAZ & ", " &
            "GEWfb_ust = " & gAZ & StrFld(mGEWERKE.GEWfb_ust) & gAZ & ", " &
            "GEWfb_brutto = " & gAZ & StrFld(mGEWERKE.GEWfb_brutto) & gAZ & ", " &
            "GEWnt_netto = " & gAZ & StrFld(mGEWERKE.GEWnt_netto) & gAZ & ", " &
            "GEWnt_ust = " & gAZ & StrFld(mGEWERKE.GEWnt_ust) & gAZ & ", " &
            "GEWnt_brutto = " & gAZ & StrFld(mGEWERKE.GEWnt_brutto) & gAZ & ", " &
            "GEWpr_nettoA = " & gAZ & StrFld(mGEWERKE.GEWpr_nettoA) & gAZ & ", " &
            "GEWpr_ustA = " & gAZ & StrFld(mGEWERKE.GEWpr_ustA) & gAZ & ", " &
            "GEWpr_bruttoA = " & gAZ & StrFld(mGEWERKE.GEWpr_bruttoA) & gAZ & ", " &
            "GEWintern = " & CStr(mGEWERKE.GEWintern) & ", " &
            "GEWkonto = ?, " &
            "GEWkostSt = ?, " &
            "GEWkostTr = ?, " &
            "GEWangebot = " & CStr(mGEWERKE.GEWangebot) & ", " &
            "GEWloek = ?, " &
            "GEWaeda = " & gAZ & CStr(nAEDA) & gAZ & ", " &
            "GEWaeuser = ?, " &
            "GEWerda = " & gAZ & CStr(mGEWERKE.GEWerda) & gAZ & ", " &
            "GEWeruser = ?" &
            "  WHERE GEWprojektnr = " & mGEWERKE.GEWprojektnr & " AND GEWbaulos = ? AND GEWgewgruppe = ?" &
            " AND GEWgewerknr = ?"
        ' Twenty ? placeholders: seventeen in SET, in the order below, then three in WHERE.
        Dim xCommand As New OleDb.OleDbCommand(xUpdate, gCnn)
        ' These first three bind the SET values for GEWbaulos, GEWgewgruppe and GEWgewerknr, which
        ' write the key columns back to themselves.
        xCommand.Parameters.AddWithValue("@GEWbaulos", If(mGEWERKE.GEWbaulos, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(mGEWERKE.GEWgewgruppe, ""))
        xCommand.Parameters.AddWithValue("@GEWgewerknr", If(mGEWERKE.GEWgewerknr, ""))
        xCommand.Parameters.AddWithValue("@GEWgwvorlage", If(mGEWERKE.GEWgwvorlage, ""))
        xCommand.Parameters.AddWithValue("@GEWnummer", If(mGEWERKE.GEWnummer, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppeU", If(mGEWERKE.GEWgewgruppeU, ""))
        xCommand.Parameters.AddWithValue("@GEWart", If(mGEWERKE.GEWart, ""))
        xCommand.Parameters.AddWithValue("@GEWbezeichnung", If(mGEWERKE.GEWbezeichnung, ""))
        xCommand.Parameters.AddWithValue("@GEWberechnung", If(mGEWERKE.GEWberechnung, ""))
        xCommand.Parameters.AddWithValue("@GEWbemerkung", If(mGEWERKE.GEWbemerkung, ""))
        xCommand.Parameters.AddWithValue("@GEWkostenart", If(mGEWERKE.GEWkostenart, ""))
        xCommand.Parameters.AddWithValue("@GEWkonto", If(mGEWERKE.GEWkonto, ""))
        xCommand.Parameters.AddWithValue("@GEWkostSt", If(mGEWERKE.GEWkostSt, ""))
        xCommand.Parameters.AddWithValue("@GEWkostTr", If(mGEWERKE.GEWkostTr, ""))
        xCommand.Parameters.AddWithValue("@GEWloek", If(mGEWERKE.GEWloek, ""))
        ' GEWaeuser is bound from nAEUSER rather than from the object, so *AUTOJOB keeps the
        ' stored user and every other caller records gWinUser.
        xCommand.Parameters.AddWithValue("@GEWaeuser", If(nAEUSER, ""))
        xCommand.Parameters.AddWithValue("@GEWeruser", If(mGEWERKE.GEWeruser, ""))
        ' The three WHERE parameters repeat the key values; they have to stay last to match the
        ' last three placeholders.
        xCommand.Parameters.AddWithValue("@wGEWbaulos", If(mGEWERKE.GEWbaulos, ""))
        xCommand.Parameters.AddWithValue("@wGEWgewgruppe", If(mGEWERKE.GEWgewgruppe, ""))
        xCommand.Parameters.AddWithValue("@wGEWgewerknr", If(mGEWERKE.GEWgewerknr, ""))
        ' A False from OleCommand returns False without a message from here.
        If Not (OleCommand(xCommand, "GEWERKE")) Then Return False
        Update_GEWERKE = True
        Exit Function

errohandle:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GEWERKE")
        Return False
    End Function

    ''' <summary>
    ''' Rewrites only the description, the change stamp (Now and gWinUser) and the creation fields
    ''' taken from the object, matching all five key columns. It does no CheckAEDA check.
    ''' </summary>
    Function Update_GEWERKE_date(mGEWERKE) As Boolean
        Dim objRead As New GEWERKE
        On Error GoTo errohandle

        Dim xUpdate As String
        ' Now and GEWerda are concatenated in their default string form between gAZ. The four ?
        ' placeholders before WHERE and the four in it are bound in order below.
        xUpdate = "UPDATE GEWERKE set " & "GEWbezeichnung = ?, " &
            "GEWaeda = " & gAZ & Now & gAZ & ", " &
            "GEWaeuser = ?, " &
            "GEWerda = " & gAZ & mGEWERKE.GEWerda & gAZ & ", " &
            "GEWeruser = ?" &
            " WHERE GEWprojektnr = " & mGEWERKE.GEWprojektnr & " AND GEWbaulos = ?" &
            " AND GEWgewgruppe = ?" &
            " AND GEWgewgruppeU = ?" &
            " AND GEWgewerknr = ?"
        Dim xCommand As New OleDb.OleDbCommand(xUpdate, gCnn)
        xCommand.Parameters.AddWithValue("@GEWbezeichnung", If(mGEWERKE.GEWbezeichnung, ""))
        ' The change user comes from gWinUser, not from the object, and the *AUTOJOB rule of
        ' Update_GEWERKE does not apply here.
        xCommand.Parameters.AddWithValue("@GEWaeuser", If(gWinUser, ""))
        xCommand.Parameters.AddWithValue("@GEWeruser", If(mGEWERKE.GEWeruser, ""))
        ' The WHERE values follow the three SET values in placeholder order.
        xCommand.Parameters.AddWithValue("@GEWbaulos", If(mGEWERKE.GEWbaulos, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(mGEWERKE.GEWgewgruppe, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppeU", If(mGEWERKE.GEWgewgruppeU, ""))
        xCommand.Parameters.AddWithValue("@GEWgewerknr", If(mGEWERKE.GEWgewerknr, ""))
        If Not (OleCommand(xCommand, "GEWERKE")) Then Return False
        Update_GEWERKE_date = True
        Exit Function

errohandle:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GEWERKE_date")
        Return False
    End Function

    ''' <summary>
    ''' Writes only GEWfstdate and GEWfstproz. It changes no change stamp and matches all five key
    ''' columns.
    ''' </summary>
    Function Update_GEWERKE_FST(mGEWERKE) As Boolean
        Dim objRead As New GEWERKE
        On Error GoTo errohandle

        Dim xUpdate As String
        ' GEWfstdate is concatenated in its default string form between gAZ; only the four WHERE
        ' keys are parameters.
        xUpdate = "UPDATE GEWERKE set " & "GEWfstdate = " & gAZ & mGEWERKE.GEWfstdate & gAZ & ", " &
            "GEWfstproz = " & gAZ & StrFld(mGEWERKE.GEWfstproz) & gAZ &
            " WHERE GEWprojektnr = " & mGEWERKE.GEWprojektnr & " AND GEWbaulos = ?" &
            " AND GEWgewgruppe = ?" &
            " AND GEWgewgruppeU = ?" &
            " AND GEWgewerknr = ?"
        Dim xCommand As New OleDb.OleDbCommand(xUpdate, gCnn)
        xCommand.Parameters.AddWithValue("@GEWbaulos", If(mGEWERKE.GEWbaulos, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(mGEWERKE.GEWgewgruppe, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppeU", If(mGEWERKE.GEWgewgruppeU, ""))
        xCommand.Parameters.AddWithValue("@GEWgewerknr", If(mGEWERKE.GEWgewerknr, ""))
        If Not (OleCommand(xCommand, "GEWERKE")) Then Return False
        Update_GEWERKE_FST = True
        Exit Function

errohandle:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GEWERKE_FST")
        Return False
    End Function

    ''' <summary>
    ''' Writes only the vp triple, matching all five key columns, and leaves the change stamp alone.
    ''' </summary>
    Function Update_GEWERKE_VP(mGEWERKE As GEWERKE) As Boolean
        Dim objRead As New GEWERKE
        On Error GoTo errohandle

        Dim xUpdate As String

        ' The string literal spans two source lines, so the line break and indentation become part
        ' of the SQL text between the brutto and ust assignments.
        xUpdate = "UPDATE GEWERKE set GEWvp_brutto = " & gAZ & StrFld(mGEWERKE.GEWvp_brutto) & gAZ & ", 
                                      GEWvp_ust = " & gAZ & StrFld(mGEWERKE.GEWvp_ust) & gAZ & ", " &
            "GEWvp_netto = " & gAZ & StrFld(mGEWERKE.GEWvp_netto) & gAZ &
            " WHERE GEWprojektnr = " & mGEWERKE.GEWprojektnr & " AND GEWbaulos = ?" &
            " AND GEWgewgruppe = ?" &
            " AND GEWgewgruppeU = ?" &
            " AND GEWgewerknr = ?"

        Dim xCommand As New OleDb.OleDbCommand(xUpdate, gCnn)
        ' Four WHERE placeholders bound in the order baulos, gewgruppe, gewgruppeU, gewerknr.
        xCommand.Parameters.AddWithValue("@GEWbaulos", If(mGEWERKE.GEWbaulos, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(mGEWERKE.GEWgewgruppe, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppeU", If(mGEWERKE.GEWgewgruppeU, ""))
        xCommand.Parameters.AddWithValue("@GEWgewerknr", If(mGEWERKE.GEWgewerknr, ""))
        If Not (OleCommand(xCommand, "GEWERKE")) Then Return False
        Update_GEWERKE_VP = True
        Exit Function

errohandle:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GEWERKE_VP")
        Return False
    End Function

    ''' <summary>
    ''' Writes only the fb triple, matching all five key columns.
    ''' </summary>
    Function Update_GEWERKE_FB(mGEWERKE As GEWERKE) As Boolean
        Dim objRead As New GEWERKE
        On Error GoTo errohandle

        Dim xUpdate As String

        ' Here the WHERE clause lists GEWgewgruppeU before GEWgewgruppe, and the parameters below
        ' are added in that same order.
        xUpdate = "UPDATE GEWERKE set GEWfb_brutto = " & gAZ & StrFld(mGEWERKE.GEWfb_brutto) & gAZ & ", 
                                      GEWfb_ust = " & gAZ & StrFld(mGEWERKE.GEWfb_ust) & gAZ & ", " &
            "GEWfb_netto = " & gAZ & StrFld(mGEWERKE.GEWfb_netto) & gAZ &
            " WHERE GEWprojektnr = " & mGEWERKE.GEWprojektnr & " AND GEWbaulos = ?" &
            " AND GEWgewgruppeU = ?" &
            " AND GEWgewgruppe = ?" &
            " AND GEWgewerknr = ?"

        Dim xCommand As New OleDb.OleDbCommand(xUpdate, gCnn)
        ' The order baulos, gewgruppeU, gewgruppe, gewerknr matches the placeholders above;
        ' swapping these two lines would bind each value to the other column.
        xCommand.Parameters.AddWithValue("@GEWbaulos", If(mGEWERKE.GEWbaulos, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppeU", If(mGEWERKE.GEWgewgruppeU, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(mGEWERKE.GEWgewgruppe, ""))
        xCommand.Parameters.AddWithValue("@GEWgewerknr", If(mGEWERKE.GEWgewerknr, ""))
        If Not (OleCommand(xCommand, "GEWERKE")) Then Return False
        Update_GEWERKE_FB = True
        Exit Function

errohandle:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GEWERKE_FB")
        Return False
    End Function

    ''' <summary>
    ''' Writes only the za triple and matches on three key columns, so every row sharing those keys,
    ''' whatever its GEWgewgruppeU, gets the same values.
    ''' </summary>
    Function Update_GEWERKE_ZA(mGEWERKE As GEWERKE) As Boolean
        Dim objRead As New GEWERKE
        On Error GoTo errohandle

        Dim xUpdate As String

        ' The multi-line literal puts the line break into the SQL text; only the three WHERE keys
        ' are parameters.
        xUpdate = "UPDATE GEWERKE set GEWza_brutto = " & gAZ & StrFld(mGEWERKE.GEWza_brutto) & gAZ & ", 
                                      GEWza_ust = " & gAZ & StrFld(mGEWERKE.GEWza_ust) & gAZ & ", " &
            "GEWza_netto = " & gAZ & StrFld(mGEWERKE.GEWza_netto) & gAZ &
            " WHERE GEWprojektnr = " & mGEWERKE.GEWprojektnr & " AND GEWbaulos = ?" &
            " AND GEWgewgruppe = ?" &
            " AND GEWgewerknr = ?"

        Dim xCommand As New OleDb.OleDbCommand(xUpdate, gCnn)
        xCommand.Parameters.AddWithValue("@GEWbaulos", If(mGEWERKE.GEWbaulos, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(mGEWERKE.GEWgewgruppe, ""))
        xCommand.Parameters.AddWithValue("@GEWgewerknr", If(mGEWERKE.GEWgewerknr, ""))
        If Not (OleCommand(xCommand, "GEWERKE")) Then Return False
        Update_GEWERKE_ZA = True
        Exit Function

errohandle:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GEWERKE_ZA")
        Return False
    End Function


    ''' <summary>
    ''' Recomputes the A triple from the passed object's current amounts and flags and writes only
    ''' GEWkzprks and the A triple. The passed object keeps the computed values afterwards.
    ''' </summary>
    Function Update_GEWERKE_PRA(mGEWERKE As GEWERKE) As Boolean
        Dim objRead As New GEWERKE
        On Error GoTo errohandle

        ' The same rule sequence appears in Update_GEWERKE, so both write paths give the same A
        ' triple only while the two copies match. This copy lacks the ps reset and the first,
        ' inner zeroing step.
        mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWks_netto
        mGEWERKE.GEWpr_ustA = mGEWERKE.GEWks_ust
        mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWks_brutto
        'SchlussNetto ist da
        If mGEWERKE.GEWkzvergeben = True And mGEWERKE.GEWpr_netto <> 0 And PARKM8.x4 = "J" And mGEWERKE._WVvorhanden > 0 Then
            ' Awarded records with pr_netto set, "J" and a WVERTRAG row start from pr instead of
            ' ks. Objects built in memory keep _WVvorhanden at 0, so this never fires for them.
            mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWpr_netto
            mGEWERKE.GEWpr_ustA = mGEWERKE.GEWpr_ust
            mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWpr_brutto
        End If

        ' Non-negative ks: the larger of ks, pr and a non-zero re wins. Example: ks 100, pr 90, re
        ' 110 gives 110.
        If mGEWERKE.GEWks_netto >= 0 Then
            If mGEWERKE.GEWpr_netto >= mGEWERKE.GEWks_netto Then
                mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWpr_netto
                mGEWERKE.GEWpr_ustA = mGEWERKE.GEWpr_ust
                mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWpr_brutto
            End If
            If mGEWERKE.GEWre_netto >= mGEWERKE.GEWpr_nettoA And mGEWERKE.GEWre_netto <> 0 Then
                mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWre_netto
                mGEWERKE.GEWpr_ustA = mGEWERKE.GEWre_ust
                mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWre_brutto
            End If
        End If

        ' Negative ks: the smaller of ks, pr and a non-zero re wins. Example: ks -50, pr -40, re
        ' -70 gives -70.
        If mGEWERKE.GEWks_netto < 0 Then
            If mGEWERKE.GEWpr_netto <= mGEWERKE.GEWks_netto Then
                mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWpr_netto
                mGEWERKE.GEWpr_ustA = mGEWERKE.GEWpr_ust
                mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWpr_brutto
            End If
            If mGEWERKE.GEWre_netto <= mGEWERKE.GEWpr_nettoA And mGEWERKE.GEWre_netto <> 0 Then
                mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWre_netto
                mGEWERKE.GEWpr_ustA = mGEWERKE.GEWre_ust
                mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWre_brutto
            End If
        End If

        ' Clears A for awarded records with vs and re both zero when "J" and a WVERTRAG row hold.
        If mGEWERKE.GEWkzvergeben = True And mGEWERKE.GEWvs_netto = 0 And mGEWERKE.GEWre_netto = 0 And PARKM8.x4 = "J" And mGEWERKE._WVvorhanden > 0 Then
            mGEWERKE.GEWpr_nettoA = 0
            mGEWERKE.GEWpr_ustA = 0
            mGEWERKE.GEWpr_bruttoA = 0
        End If


        ' "F" bounds A by the fb triple; anything else by the za triple, in the direction of the
        ' ks sign.
        If PARKM2.x6 = "F" Then    'Wenn PARKM2Fertigstellung
            'Fertigstellung
            If mGEWERKE.GEWkzabgerechnet = True Then
                mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWre_netto
                mGEWERKE.GEWpr_ustA = mGEWERKE.GEWre_ust
                mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWre_brutto
            End If

            If mGEWERKE.GEWks_netto >= 0 Then
                If mGEWERKE.GEWpr_nettoA <= mGEWERKE.GEWfb_netto Then
                    mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWfb_netto
                    mGEWERKE.GEWpr_ustA = mGEWERKE.GEWfb_ust
                    mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWfb_brutto
                End If
            Else
                If mGEWERKE.GEWpr_nettoA >= mGEWERKE.GEWfb_netto Then
                    mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWfb_netto
                    mGEWERKE.GEWpr_ustA = mGEWERKE.GEWfb_ust
                    mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWfb_brutto
                End If
            End If
        Else
            'Ziel
            If mGEWERKE.GEWkzabgerechnet = True Then
                mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWre_netto
                mGEWERKE.GEWpr_ustA = mGEWERKE.GEWre_ust
                mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWre_brutto
            End If

            If mGEWERKE.GEWks_netto >= 0 Then
                If mGEWERKE.GEWpr_nettoA <= mGEWERKE.GEWza_netto Then 'crazy
                    mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWza_netto 'crazy
                    mGEWERKE.GEWpr_ustA = mGEWERKE.GEWza_ust 'crazy
                    mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWza_brutto 'crazy
                End If
            Else
                If mGEWERKE.GEWpr_nettoA >= mGEWERKE.GEWza_netto Then
                    mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWza_netto 'crazy
                    mGEWERKE.GEWpr_ustA = mGEWERKE.GEWza_ust 'crazy
                    mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWza_brutto 'crazy
                End If
            End If
        End If
        'so sicher ist sicher - wenn alles leer ist wird Berauf angezeigt
        If mGEWERKE.GEWpr_nettoA = 0 Then
            ' A zero A netto takes the re triple as a last resort.
            mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWre_netto
            mGEWERKE.GEWpr_ustA = mGEWERKE.GEWre_ust
            mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWre_brutto
        End If
        'Restkosten
        If mGEWERKE.GEWkzprks = True Then
            ' GEWkzprks wins over all earlier rules by copying the ka triple.
            mGEWERKE.GEWpr_nettoA = mGEWERKE.GEWka_netto
            mGEWERKE.GEWpr_ustA = mGEWERKE.GEWka_ust
            mGEWERKE.GEWpr_bruttoA = mGEWERKE.GEWka_brutto
        End If

        Dim xUpdate As String

        ' Writes GEWkzprks as a bare CStr (-1 or 0) and the A triple via StrFld, matching on three
        ' key columns.
        xUpdate = "UPDATE GEWERKE set GEWkzprks = " & CStr(mGEWERKE.GEWkzprks) & ", 
                                      GEWpr_nettoA = " & gAZ & StrFld(mGEWERKE.GEWpr_nettoA) & gAZ & ", " &
            "GEWpr_ustA = " & gAZ & StrFld(mGEWERKE.GEWpr_ustA) & gAZ & ", " &
            "GEWpr_bruttoA = " & gAZ & StrFld(mGEWERKE.GEWpr_bruttoA) & gAZ &
            "  WHERE GEWprojektnr = " & mGEWERKE.GEWprojektnr & " AND GEWbaulos = ?" &
            " AND GEWgewgruppe = ?" &
            " AND GEWgewerknr = ?"

        ' Only the three WHERE keys are parameters, added in placeholder order.
        Dim xCommand As New OleDb.OleDbCommand(xUpdate, gCnn)
        xCommand.Parameters.AddWithValue("@GEWbaulos", If(mGEWERKE.GEWbaulos, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(mGEWERKE.GEWgewgruppe, ""))
        xCommand.Parameters.AddWithValue("@GEWgewerknr", If(mGEWERKE.GEWgewerknr, ""))
        If Not (OleCommand(xCommand, "GEWERKE")) Then Return False
        Update_GEWERKE_PRA = True
        Exit Function

errohandle:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GEWERKE_PRA")
        Return False
    End Function

    ''' <summary>
    ''' Writes the ks triple and stamps GEWaeda with Now and GEWaeuser with gWinUser, matching on
    ''' three key columns. It does not recompute the A triple.
    ''' </summary>
    Function Update_GEWERKE_KS(mGEWERKE As GEWERKE) As Boolean
        Dim objRead As New GEWERKE
        On Error GoTo errohandle

        Dim xUpdate As String

        ' The GEWaeuser placeholder comes before the three WHERE placeholders, so its parameter is
        ' added first below.
        xUpdate = "UPDATE GEWERKE set GEWks_brutto = " & gAZ & StrFld(mGEWERKE.GEWks_brutto) & gAZ & ", 
                                      GEWks_ust = " & gAZ & StrFld(mGEWERKE.GEWks_ust) & gAZ & ", " &
            "GEWks_netto = " & gAZ & StrFld(mGEWERKE.GEWks_netto) & gAZ & ", " &
        "GEWaeda = " & gAZ & Now & gAZ & ", " &
            "GEWaeuser = ?" &
            " WHERE GEWprojektnr = " & mGEWERKE.GEWprojektnr & " AND GEWbaulos = ?" &
            " AND GEWgewgruppe = ?" &
            " AND GEWgewerknr = ?"

        Dim xCommand As New OleDb.OleDbCommand(xUpdate, gCnn)
        ' The first parameter fills the SET placeholder for GEWaeuser; the next three fill the
        ' WHERE keys.
        xCommand.Parameters.AddWithValue("@GEWaeuser", If(gWinUser, ""))
        xCommand.Parameters.AddWithValue("@GEWbaulos", If(mGEWERKE.GEWbaulos, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(mGEWERKE.GEWgewgruppe, ""))
        xCommand.Parameters.AddWithValue("@GEWgewerknr", If(mGEWERKE.GEWgewerknr, ""))
        If Not (OleCommand(xCommand, "GEWERKE")) Then Return False
        Update_GEWERKE_KS = True
        Exit Function

errohandle:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GEWERKE_FB")
        Return False
    End Function

    ''' <summary>
    ''' Writes only GEWwert and GEWberechnung, matching all five key columns. The parameter is
    ''' untyped, so property access is late bound.
    ''' </summary>
    Function Update_GEWERKE_Berechnung(mGEWERKE) As Boolean
        Dim objRead As New GEWERKE
        On Error GoTo errohandle

        Dim xUpdate As String
        ' GEWwert goes through StrFld between gAZ; GEWberechnung is the first ? placeholder, bound
        ' before the four keys.
        xUpdate = "UPDATE GEWERKE set " & "GEWwert = " & gAZ & StrFld(mGEWERKE.GEWwert) & gAZ & ", " &
            "GEWberechnung = ?" &
            " WHERE GEWprojektnr = " & mGEWERKE.GEWprojektnr & " AND GEWbaulos = ?" &
            " AND GEWgewgruppe = ?" &
            " AND GEWgewgruppeU = ?" &
            " AND GEWgewerknr = ?"
        Dim xCommand As New OleDb.OleDbCommand(xUpdate, gCnn)
        xCommand.Parameters.AddWithValue("@GEWberechnung", If(mGEWERKE.GEWberechnung, ""))
        xCommand.Parameters.AddWithValue("@GEWbaulos", If(mGEWERKE.GEWbaulos, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(mGEWERKE.GEWgewgruppe, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppeU", If(mGEWERKE.GEWgewgruppeU, ""))
        xCommand.Parameters.AddWithValue("@GEWgewerknr", If(mGEWERKE.GEWgewerknr, ""))
        If Not (OleCommand(xCommand, "GEWERKE")) Then Return False
        Update_GEWERKE_Berechnung = True
        Exit Function

errohandle:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GEWERKE_Berechnung")
        Return False
    End Function

    ''' <summary>
    ''' Inserts the passed object as a new row and then stores the derived A triple through
    ''' Update_GEWERKE_PRA. nCheck = False runs the statement directly and treats a duplicate key as
    ''' success.
    ''' </summary>
    Function Insert_GEWERKE(mGEWERKE As GEWERKE, Optional nCheck As Boolean = True) As Boolean

        ' Errors from the ExecuteNonQuery, from OleCommand or from the string building all land in
        ' errohandle, which tells duplicates apart.
        On Error GoTo errohandle

        ' The same "*" or " " normalisation as Update_GEWERKE, before Replace_Az.
        If mGEWERKE.GEWloek <> "*" Then mGEWERKE.GEWloek = " "

        ' Changes the object's strings in place, so the caller's object ends up with single quotes
        ' wherever it had double quotes.
        Replace_Az(mGEWERKE)

        Dim xInsert As String
        ' Column and value order must line up one to one. There are seventeen ? placeholders,
        ' bound in the order of the parameters added below. GEWaeda and GEWerda both get Now (two
        ' separate Now calls), and the object's own date and user values for them are not used.
        xInsert = "INSERT INTO GEWERKE (GEWprojektnr, " &
            "GEWbaulos, " &
            "GEWgewgruppe, " &
            "GEWgewerknr, " &
            "GEWgwvorlage, " &
            "GEWnummer, " &
            "GEWgewgruppeU, " &
            "GEWart, " &
            "GEWbezeichnung, " &
            "GEWwert, " &
            "GEWberechnung, " &
            "GEWustproz, " &
            "GEWka_netto, " &
            "GEWks_netto, " &
            "GEWvs_netto, " &
            "GEWpr_netto, " &
            "GEWre_netto, " &
            "GEWza_netto, " &
            "GEWka_ust, " &
            "GEWks_ust, " &
            "GEWvs_ust, " &
            "GEWpr_ust, " &
            "GEWre_ust, " &
            "GEWza_ust, " &
            "GEWka_brutto, " &
            "GEWks_brutto, " &
            "GEWvs_brutto, " &
            "GEWpr_brutto, " &
            "GEWre_brutto, " &
            "GEWza_brutto, " &
            "GEWbemerkung, " &
            "GEWstoreid, " &
            "GEWkostenart, " &
            "GEWkzvergeben, " &
            "GEWkzprks, " &
            "GEWkzabgerechnet, " &
            "GEWaufschlag, " &
            "GEWsolldb, " &
            "GEWps_netto, " &
            "GEWps_ust, " &
            "GEWps_brutto, " &
            "GEWfstdate, " &
            "GEWfstproz, " &
            "GEWvp_netto, " &
            "GEWvp_ust, " &
            "GEWvp_brutto, " &
            "GEWfb_netto, " &
            "GEWfb_ust, " &
            "GEWfb_brutto, " &
            "GEWnt_netto, " &
            "GEWnt_ust, " &
            "GEWnt_brutto, " &
            "GEWpr_nettoA, " &
            "GEWpr_ustA, " &
            "GEWpr_bruttoA, " &
            "GEWintern, " &
            "GEWkonto, " &
            "GEWkostSt, " &
            "GEWkostTr, " &
            "GEWangebot, " &
            "GEWloek, " &
            "GEWaeda, " &
            "GEWaeuser, " &
            "GEWerda, " &
            "GEWeruser) VALUES (" & gAZ & mGEWERKE.GEWprojektnr & gAZ & ", ?, ?, ?, ?, ?, ?, ?, ?, " & gAZ & StrFld(mGEWERKE.GEWwert) & gAZ & ", ?, " & gAZ & StrFld(mGEWERKE.GEWustproz) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWka_netto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWks_netto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWvs_netto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWpr_netto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWre_netto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWza_netto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWka_ust) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWks_ust) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWvs_ust) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWpr_ust) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWre_ust) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWza_ust) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWka_brutto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWks_brutto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWvs_brutto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWpr_brutto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWre_brutto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWza_brutto) & gAZ & ", ?, " & gAZ & CStr(mGEWERKE.GEWstoreid) & gAZ & ", ?, " &
            CStr(mGEWERKE.GEWkzvergeben) & ", " & CStr(mGEWERKE.GEWkzprks) & ", " & CStr(mGEWERKE.GEWkzabgerechnet) & ", " & gAZ & StrFld(mGEWERKE.GEWaufschlag) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWsolldb) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWps_netto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWps_ust) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWps_brutto) & gAZ & ", " & gAZ & CStr(mGEWERKE.GEWfstdate) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWfstproz) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWvp_netto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWvp_ust) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWvp_brutto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWfb_netto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWfb_ust) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWfb_brutto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWnt_netto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWnt_ust) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWnt_brutto) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWpr_nettoA) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWpr_ustA) & gAZ & ", " & gAZ & StrFld(mGEWERKE.GEWpr_bruttoA) & gAZ & ", " &
            CStr(mGEWERKE.GEWintern) & ", ?, ?, ?, " &
            CStr(mGEWERKE.GEWangebot) & ", ?, " & gAZ & Now & gAZ & ", ?, " & gAZ & Now & gAZ & ", ?)"

        ' The parameter order must follow the ? order in VALUES: the eight strings after the
        ' project number, GEWberechnung, GEWbemerkung, GEWkostenart, the three account fields,
        ' GEWloek, then the two users.
        Dim xCommand As New OleDb.OleDbCommand(xInsert, gCnn)
        xCommand.Parameters.AddWithValue("@GEWbaulos", If(mGEWERKE.GEWbaulos, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(mGEWERKE.GEWgewgruppe, ""))
        xCommand.Parameters.AddWithValue("@GEWgewerknr", If(mGEWERKE.GEWgewerknr, ""))
        xCommand.Parameters.AddWithValue("@GEWgwvorlage", If(mGEWERKE.GEWgwvorlage, ""))
        xCommand.Parameters.AddWithValue("@GEWnummer", If(mGEWERKE.GEWnummer, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppeU", If(mGEWERKE.GEWgewgruppeU, ""))
        xCommand.Parameters.AddWithValue("@GEWart", If(mGEWERKE.GEWart, ""))
        xCommand.Parameters.AddWithValue("@GEWbezeichnung", If(mGEWERKE.GEWbezeichnung, ""))
        xCommand.Parameters.AddWithValue("@GEWberechnung", If(mGEWERKE.GEWberechnung, ""))
        xCommand.Parameters.AddWithValue("@GEWbemerkung", If(mGEWERKE.GEWbemerkung, ""))
        xCommand.Parameters.AddWithValue("@GEWkostenart", If(mGEWERKE.GEWkostenart, ""))
        xCommand.Parameters.AddWithValue("@GEWkonto", If(mGEWERKE.GEWkonto, ""))
        xCommand.Parameters.AddWithValue("@GEWkostSt", If(mGEWERKE.GEWkostSt, ""))
        xCommand.Parameters.AddWithValue("@GEWkostTr", If(mGEWERKE.GEWkostTr, ""))
        xCommand.Parameters.AddWithValue("@GEWloek", If(mGEWERKE.GEWloek, ""))
        ' Both GEWaeuser and GEWeruser are bound from gWinUser rather than from the object.
        xCommand.Parameters.AddWithValue("@GEWaeuser", If(gWinUser, ""))
        xCommand.Parameters.AddWithValue("@GEWeruser", If(gWinUser, ""))
        ' With nCheck False the command runs directly without OleCommand, and any error, including
        ' a duplicate key, goes to errohandle.
        If nCheck = False Then
            xCommand.ExecuteNonQuery()
        Else
            ' With nCheck True, a False from OleCommand returns False before Update_GEWERKE_PRA
            ' runs.
            If Not (OleCommand(xCommand, "GEWERKE")) Then Return False
        End If

        ' Recomputes and writes the A triple for the new row; its Boolean result is ignored, so
        ' the insert reports success even if this step fails.
        Update_GEWERKE_PRA(mGEWERKE)

        Insert_GEWERKE = True
        Exit Function
' Duplicate keys, as judged by DupKeyError on the error text, are handled by nCheck. Any other
' error shows its number and text and returns False.
errohandle:
        'Die Fatalen "schon anelegt" Meldungen sind bei großen Rechenwerken im Moment nicht aufzulösen
        If DupKeyError(Err.Description) Then
            ' nCheck True reports the existing key to the user and returns False.
            If nCheck Then
                MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert GEWERKE")
                Return False
            Else
                ' nCheck False treats the existing row as success without a message, and
                ' Update_GEWERKE_PRA is skipped for it.
                Return True
            End If
        Else
            ' Non-duplicate errors always show a message and return False, whatever nCheck is.
            MsgBox("Fehler: " & CStr(Err.Number) & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert GEWERKE")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns a new filled instance for the first row matching the three key columns, including
    ''' whether a WVERTRAG row exists. It returns Nothing when no row matches or an error occurs.
    ''' </summary>
    Function Read_GEWERKE(nGEWprojektnr As Long, nGEWbaulos As String, nGEWgewgruppe As String, nGEWgewerknr As String) As GEWERKE
        Dim xGEWERKE As New GEWERKE
        On Error GoTo errohandle
        Dim xSelect As String
        ' The correlated subquery yields 1 when at least one WVERTRAG row has the same project,
        ' baulos, gewgruppe and gewerknr, and NULL otherwise. The value lands in _WVvorhanden.
        xSelect = "SELECT GEWERKE.*, (SELECT TOP 1 1 from WVERTRAG WHERE GEWprojektnr = WVprojektnr AND GEWbaulos = WVbaulos AND GEWgewgruppe = WVgewgruppe AND GEWgewerknr = WVgewerknr) as WVvorhanden " &
                  " FROM GEWERKE WHERE GEWprojektnr = " & nGEWprojektnr & " AND GEWbaulos = ?" &
                  " AND GEWgewgruppe = ?" &
                  " AND GEWgewerknr = ?"
        ' Three ? placeholders, bound in the order baulos, gewgruppe, gewerknr.
        Dim xCommand As New OleDb.OleDbCommand(xSelect, gCnn)
        xCommand.Parameters.AddWithValue("@GEWbaulos", If(nGEWbaulos, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(nGEWgewgruppe, ""))
        xCommand.Parameters.AddWithValue("@GEWgewerknr", If(nGEWgewerknr, ""))
        Dim xReader As OleDb.OleDbDataReader
        ' Runs on the shared gCnn; the reader is closed below on the normal path.
        xReader = xCommand.ExecuteReader()

        ' Advances to the first row only; with several matching rows (possible because
        ' GEWgewgruppeU is not in the key here) the first one is used.
        xReader.Read()
        ' HasRows is false for an empty result, and the method then returns Nothing instead of an
        ' empty instance.
        If xReader.HasRows Then
            ' Each column goes through CheckDBNull with its type tag, so a NULL becomes the
            ' default that CheckDBNull returns for that type.
            xGEWERKE.GEWprojektnr = CheckDBNull(xReader.Item("GEWprojektnr"), enumObjectType.LngType)
            xGEWERKE.GEWbaulos = CheckDBNull(xReader.Item("GEWbaulos"), enumObjectType.StrType)
            xGEWERKE.GEWgewgruppe = CheckDBNull(xReader.Item("GEWgewgruppe"), enumObjectType.StrType)
            xGEWERKE.GEWgewerknr = CheckDBNull(xReader.Item("GEWgewerknr"), enumObjectType.StrType)
            xGEWERKE.GEWgwvorlage = CheckDBNull(xReader.Item("GEWgwvorlage"), enumObjectType.StrType)
            xGEWERKE.GEWnummer = CheckDBNull(xReader.Item("GEWnummer"), enumObjectType.StrType)
            xGEWERKE.GEWgewgruppeU = CheckDBNull(xReader.Item("GEWgewgruppeU"), enumObjectType.StrType)
            xGEWERKE.GEWart = CheckDBNull(xReader.Item("GEWart"), enumObjectType.StrType)
            xGEWERKE.GEWbezeichnung = CheckDBNull(xReader.Item("GEWbezeichnung"), enumObjectType.StrType)
            xGEWERKE.GEWwert = CheckDBNull(xReader.Item("GEWwert"), enumObjectType.curType)
            xGEWERKE.GEWberechnung = CheckDBNull(xReader.Item("GEWberechnung"), enumObjectType.StrType)
            xGEWERKE.GEWustproz = CheckDBNull(xReader.Item("GEWustproz"), enumObjectType.curType)
            xGEWERKE.GEWka_netto = CheckDBNull(xReader.Item("GEWka_netto"), enumObjectType.curType)
            xGEWERKE.GEWks_netto = CheckDBNull(xReader.Item("GEWks_netto"), enumObjectType.curType)
            xGEWERKE.GEWvs_netto = CheckDBNull(xReader.Item("GEWvs_netto"), enumObjectType.curType)
            xGEWERKE.GEWpr_netto = CheckDBNull(xReader.Item("GEWpr_netto"), enumObjectType.curType)
            xGEWERKE.GEWre_netto = CheckDBNull(xReader.Item("GEWre_netto"), enumObjectType.curType)
            xGEWERKE.GEWza_netto = CheckDBNull(xReader.Item("GEWza_netto"), enumObjectType.curType)
            xGEWERKE.GEWka_ust = CheckDBNull(xReader.Item("GEWka_ust"), enumObjectType.curType)
            xGEWERKE.GEWks_ust = CheckDBNull(xReader.Item("GEWks_ust"), enumObjectType.curType)
            xGEWERKE.GEWvs_ust = CheckDBNull(xReader.Item("GEWvs_ust"), enumObjectType.curType)
            xGEWERKE.GEWpr_ust = CheckDBNull(xReader.Item("GEWpr_ust"), enumObjectType.curType)
            xGEWERKE.GEWre_ust = CheckDBNull(xReader.Item("GEWre_ust"), enumObjectType.curType)
            xGEWERKE.GEWza_ust = CheckDBNull(xReader.Item("GEWza_ust"), enumObjectType.curType)
            xGEWERKE.GEWka_brutto = CheckDBNull(xReader.Item("GEWka_brutto"), enumObjectType.curType)
            xGEWERKE.GEWks_brutto = CheckDBNull(xReader.Item("GEWks_brutto"), enumObjectType.curType)
            xGEWERKE.GEWvs_brutto = CheckDBNull(xReader.Item("GEWvs_brutto"), enumObjectType.curType)
            xGEWERKE.GEWpr_brutto = CheckDBNull(xReader.Item("GEWpr_brutto"), enumObjectType.curType)
            xGEWERKE.GEWre_brutto = CheckDBNull(xReader.Item("GEWre_brutto"), enumObjectType.curType)
            xGEWERKE.GEWza_brutto = CheckDBNull(xReader.Item("GEWza_brutto"), enumObjectType.curType)
            xGEWERKE.GEWbemerkung = CheckDBNull(xReader.Item("GEWbemerkung"), enumObjectType.StrType)
            xGEWERKE.GEWstoreid = CheckDBNull(xReader.Item("GEWstoreid"), enumObjectType.LngType)
            xGEWERKE.GEWkostenart = CheckDBNull(xReader.Item("GEWkostenart"), enumObjectType.StrType)
            ' Boolean columns assigned through the Integer properties end up as True or False in
            ' the Boolean fields.
            xGEWERKE.GEWkzvergeben = CheckDBNull(xReader.Item("GEWkzvergeben"), enumObjectType.BoolType)
            xGEWERKE.GEWkzprks = CheckDBNull(xReader.Item("GEWkzprks"), enumObjectType.BoolType)
            xGEWERKE.GEWkzabgerechnet = CheckDBNull(xReader.Item("GEWkzabgerechnet"), enumObjectType.BoolType)
            xGEWERKE.GEWaufschlag = CheckDBNull(xReader.Item("GEWaufschlag"), enumObjectType.curType)
            xGEWERKE.GEWsolldb = CheckDBNull(xReader.Item("GEWsolldb"), enumObjectType.curType)
            xGEWERKE.GEWps_netto = CheckDBNull(xReader.Item("GEWps_netto"), enumObjectType.curType)
            xGEWERKE.GEWps_ust = CheckDBNull(xReader.Item("GEWps_ust"), enumObjectType.curType)
            xGEWERKE.GEWps_brutto = CheckDBNull(xReader.Item("GEWps_brutto"), enumObjectType.curType)
            xGEWERKE.GEWfstdate = CheckDBNull(xReader.Item("GEWfstdate"), enumObjectType.dtmType)
            xGEWERKE.GEWfstproz = CheckDBNull(xReader.Item("GEWfstproz"), enumObjectType.curType)
            xGEWERKE.GEWvp_netto = CheckDBNull(xReader.Item("GEWvp_netto"), enumObjectType.curType)
            xGEWERKE.GEWvp_ust = CheckDBNull(xReader.Item("GEWvp_ust"), enumObjectType.curType)
            xGEWERKE.GEWvp_brutto = CheckDBNull(xReader.Item("GEWvp_brutto"), enumObjectType.curType)
            xGEWERKE.GEWfb_netto = CheckDBNull(xReader.Item("GEWfb_netto"), enumObjectType.curType)
            xGEWERKE.GEWfb_ust = CheckDBNull(xReader.Item("GEWfb_ust"), enumObjectType.curType)
            xGEWERKE.GEWfb_brutto = CheckDBNull(xReader.Item("GEWfb_brutto"), enumObjectType.curType)
            xGEWERKE.GEWnt_netto = CheckDBNull(xReader.Item("GEWnt_netto"), enumObjectType.curType)
            xGEWERKE.GEWnt_ust = CheckDBNull(xReader.Item("GEWnt_ust"), enumObjectType.curType)
            xGEWERKE.GEWnt_brutto = CheckDBNull(xReader.Item("GEWnt_brutto"), enumObjectType.curType)
            xGEWERKE.GEWpr_nettoA = CheckDBNull(xReader.Item("GEWpr_nettoA"), enumObjectType.curType)
            xGEWERKE.GEWpr_ustA = CheckDBNull(xReader.Item("GEWpr_ustA"), enumObjectType.curType)
            xGEWERKE.GEWpr_bruttoA = CheckDBNull(xReader.Item("GEWpr_bruttoA"), enumObjectType.curType)
            xGEWERKE.GEWintern = CheckDBNull(xReader.Item("GEWintern"), enumObjectType.BoolType)
            xGEWERKE.GEWkonto = CheckDBNull(xReader.Item("GEWkonto"), enumObjectType.StrType)
            xGEWERKE.GEWkostSt = CheckDBNull(xReader.Item("GEWkostSt"), enumObjectType.StrType)
            xGEWERKE.GEWkostTr = CheckDBNull(xReader.Item("GEWkostTr"), enumObjectType.StrType)
            xGEWERKE.GEWangebot = CheckDBNull(xReader.Item("GEWangebot"), enumObjectType.BoolType)
            xGEWERKE.GEWloek = CheckDBNull(xReader.Item("GEWloek"), enumObjectType.StrType)
            xGEWERKE.GEWaeda = CheckDBNull(xReader.Item("GEWaeda"), enumObjectType.dtmType)
            xGEWERKE.GEWaeuser = CheckDBNull(xReader.Item("GEWaeuser"), enumObjectType.StrType)
            xGEWERKE.GEWerda = CheckDBNull(xReader.Item("GEWerda"), enumObjectType.dtmType)
            xGEWERKE.GEWeruser = CheckDBNull(xReader.Item("GEWeruser"), enumObjectType.StrType)
            ' Only this reader fills _WVvorhanden; the A rules in both update paths test it with >
            ' 0.
            xGEWERKE._WVvorhanden = CheckDBNull(xReader.Item("WVvorhanden"), enumObjectType.LngType)
        Else
            ' An empty result hands Nothing back to the caller, so callers must check it before
            ' use.
            xGEWERKE = Nothing
        End If
        ' Closing the reader frees gCnn for the next command on the same connection.
        xReader.Close()

        Read_GEWERKE = xGEWERKE
        Exit Function

' Shows the error and returns Nothing, the same result as an empty query, apart from the message.
errohandle:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_GEWERKE")
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the same columns as Read_GEWERKE from GEWERKE_VBK, without GEWkzprks and without the
    ''' WVERTRAG lookup, so those two keep their defaults.
    ''' </summary>
    Function Read_GEWERKE_VBK(nGEWprojektnr As Long, nGEWbaulos As String, nGEWgewgruppe As String, nGEWgewerknr As String) As GEWERKE
        Dim xGEWERKE As New GEWERKE

        Try
            Dim xSelect As String
            ' The project number is concatenated; the three string keys are ? placeholders bound
            ' in order below.
            xSelect = "SELECT * FROM GEWERKE_VBK WHERE GEWprojektnr = " & nGEWprojektnr & " AND GEWbaulos = ?" &
            " AND GEWgewgruppe = ?" &
            " AND GEWgewerknr = ?"
            Dim xCommand As New OleDb.OleDbCommand(xSelect, gCnn)
            xCommand.Parameters.AddWithValue("@GEWbaulos", If(nGEWbaulos, ""))
            xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(nGEWgewgruppe, ""))
            xCommand.Parameters.AddWithValue("@GEWgewerknr", If(nGEWgewerknr, ""))
            Dim xReader As OleDb.OleDbDataReader
            xReader = xCommand.ExecuteReader()

            xReader.Read()
            If xReader.HasRows Then
                xGEWERKE.GEWprojektnr = CheckDBNull(xReader.Item("GEWprojektnr"), enumObjectType.LngType)
                xGEWERKE.GEWbaulos = CheckDBNull(xReader.Item("GEWbaulos"), enumObjectType.StrType)
                xGEWERKE.GEWgewgruppe = CheckDBNull(xReader.Item("GEWgewgruppe"), enumObjectType.StrType)
                xGEWERKE.GEWgewerknr = CheckDBNull(xReader.Item("GEWgewerknr"), enumObjectType.StrType)
                xGEWERKE.GEWgwvorlage = CheckDBNull(xReader.Item("GEWgwvorlage"), enumObjectType.StrType)
                xGEWERKE.GEWnummer = CheckDBNull(xReader.Item("GEWnummer"), enumObjectType.StrType)
                xGEWERKE.GEWgewgruppeU = CheckDBNull(xReader.Item("GEWgewgruppeU"), enumObjectType.StrType)
                xGEWERKE.GEWart = CheckDBNull(xReader.Item("GEWart"), enumObjectType.StrType)
                xGEWERKE.GEWbezeichnung = CheckDBNull(xReader.Item("GEWbezeichnung"), enumObjectType.StrType)
                xGEWERKE.GEWwert = CheckDBNull(xReader.Item("GEWwert"), enumObjectType.curType)
                xGEWERKE.GEWberechnung = CheckDBNull(xReader.Item("GEWberechnung"), enumObjectType.StrType)
                xGEWERKE.GEWustproz = CheckDBNull(xReader.Item("GEWustproz"), enumObjectType.curType)
                xGEWERKE.GEWka_netto = CheckDBNull(xReader.Item("GEWka_netto"), enumObjectType.curType)
                xGEWERKE.GEWks_netto = CheckDBNull(xReader.Item("GEWks_netto"), enumObjectType.curType)
                xGEWERKE.GEWvs_netto = CheckDBNull(xReader.Item("GEWvs_netto"), enumObjectType.curType)
                xGEWERKE.GEWpr_netto = CheckDBNull(xReader.Item("GEWpr_netto"), enumObjectType.curType)
                xGEWERKE.GEWre_netto = CheckDBNull(xReader.Item("GEWre_netto"), enumObjectType.curType)
                xGEWERKE.GEWza_netto = CheckDBNull(xReader.Item("GEWza_netto"), enumObjectType.curType)
                xGEWERKE.GEWka_ust = CheckDBNull(xReader.Item("GEWka_ust"), enumObjectType.curType)
                xGEWERKE.GEWks_ust = CheckDBNull(xReader.Item("GEWks_ust"), enumObjectType.curType)
                xGEWERKE.GEWvs_ust = CheckDBNull(xReader.Item("GEWvs_ust"), enumObjectType.curType)
                xGEWERKE.GEWpr_ust = CheckDBNull(xReader.Item("GEWpr_ust"), enumObjectType.curType)
                xGEWERKE.GEWre_ust = CheckDBNull(xReader.Item("GEWre_ust"), enumObjectType.curType)
                xGEWERKE.GEWza_ust = CheckDBNull(xReader.Item("GEWza_ust"), enumObjectType.curType)
                xGEWERKE.GEWka_brutto = CheckDBNull(xReader.Item("GEWka_brutto"), enumObjectType.curType)
                xGEWERKE.GEWks_brutto = CheckDBNull(xReader.Item("GEWks_brutto"), enumObjectType.curType)
                xGEWERKE.GEWvs_brutto = CheckDBNull(xReader.Item("GEWvs_brutto"), enumObjectType.curType)
                xGEWERKE.GEWpr_brutto = CheckDBNull(xReader.Item("GEWpr_brutto"), enumObjectType.curType)
                xGEWERKE.GEWre_brutto = CheckDBNull(xReader.Item("GEWre_brutto"), enumObjectType.curType)
                xGEWERKE.GEWza_brutto = CheckDBNull(xReader.Item("GEWza_brutto"), enumObjectType.curType)
                xGEWERKE.GEWbemerkung = CheckDBNull(xReader.Item("GEWbemerkung"), enumObjectType.StrType)
                xGEWERKE.GEWstoreid = CheckDBNull(xReader.Item("GEWstoreid"), enumObjectType.LngType)
                xGEWERKE.GEWkostenart = CheckDBNull(xReader.Item("GEWkostenart"), enumObjectType.StrType)
                ' GEWkzprks is not read here, so an instance from this method always carries False
                ' for it.
                xGEWERKE.GEWkzvergeben = CheckDBNull(xReader.Item("GEWkzvergeben"), enumObjectType.BoolType)
                xGEWERKE.GEWkzabgerechnet = CheckDBNull(xReader.Item("GEWkzabgerechnet"), enumObjectType.BoolType)
                xGEWERKE.GEWaufschlag = CheckDBNull(xReader.Item("GEWaufschlag"), enumObjectType.curType)
                xGEWERKE.GEWsolldb = CheckDBNull(xReader.Item("GEWsolldb"), enumObjectType.curType)
                xGEWERKE.GEWps_netto = CheckDBNull(xReader.Item("GEWps_netto"), enumObjectType.curType)
                xGEWERKE.GEWps_ust = CheckDBNull(xReader.Item("GEWps_ust"), enumObjectType.curType)
                xGEWERKE.GEWps_brutto = CheckDBNull(xReader.Item("GEWps_brutto"), enumObjectType.curType)
                xGEWERKE.GEWfstdate = CheckDBNull(xReader.Item("GEWfstdate"), enumObjectType.dtmType)
                xGEWERKE.GEWfstproz = CheckDBNull(xReader.Item("GEWfstproz"), enumObjectType.curType)
                xGEWERKE.GEWvp_netto = CheckDBNull(xReader.Item("GEWvp_netto"), enumObjectType.curType)
                xGEWERKE.GEWvp_ust = CheckDBNull(xReader.Item("GEWvp_ust"), enumObjectType.curType)
                xGEWERKE.GEWvp_brutto = CheckDBNull(xReader.Item("GEWvp_brutto"), enumObjectType.curType)
                xGEWERKE.GEWfb_netto = CheckDBNull(xReader.Item("GEWfb_netto"), enumObjectType.curType)
                xGEWERKE.GEWfb_ust = CheckDBNull(xReader.Item("GEWfb_ust"), enumObjectType.curType)
                xGEWERKE.GEWfb_brutto = CheckDBNull(xReader.Item("GEWfb_brutto"), enumObjectType.curType)
                xGEWERKE.GEWnt_netto = CheckDBNull(xReader.Item("GEWnt_netto"), enumObjectType.curType)
                xGEWERKE.GEWnt_ust = CheckDBNull(xReader.Item("GEWnt_ust"), enumObjectType.curType)
                xGEWERKE.GEWnt_brutto = CheckDBNull(xReader.Item("GEWnt_brutto"), enumObjectType.curType)
                xGEWERKE.GEWpr_nettoA = CheckDBNull(xReader.Item("GEWpr_nettoA"), enumObjectType.curType)
                xGEWERKE.GEWpr_ustA = CheckDBNull(xReader.Item("GEWpr_ustA"), enumObjectType.curType)
                xGEWERKE.GEWpr_bruttoA = CheckDBNull(xReader.Item("GEWpr_bruttoA"), enumObjectType.curType)
                xGEWERKE.GEWintern = CheckDBNull(xReader.Item("GEWintern"), enumObjectType.BoolType)
                xGEWERKE.GEWkonto = CheckDBNull(xReader.Item("GEWkonto"), enumObjectType.StrType)
                xGEWERKE.GEWkostSt = CheckDBNull(xReader.Item("GEWkostSt"), enumObjectType.StrType)
                xGEWERKE.GEWkostTr = CheckDBNull(xReader.Item("GEWkostTr"), enumObjectType.StrType)
                xGEWERKE.GEWangebot = CheckDBNull(xReader.Item("GEWangebot"), enumObjectType.BoolType)
                xGEWERKE.GEWloek = CheckDBNull(xReader.Item("GEWloek"), enumObjectType.StrType)
                xGEWERKE.GEWaeda = CheckDBNull(xReader.Item("GEWaeda"), enumObjectType.dtmType)
                xGEWERKE.GEWaeuser = CheckDBNull(xReader.Item("GEWaeuser"), enumObjectType.StrType)
                xGEWERKE.GEWerda = CheckDBNull(xReader.Item("GEWerda"), enumObjectType.dtmType)
                xGEWERKE.GEWeruser = CheckDBNull(xReader.Item("GEWeruser"), enumObjectType.StrType)

            Else
                ' No matching row gives Nothing.
                xGEWERKE = Nothing
            End If
            xReader.Close()
            ' The function value is set only here. An exception before this point is caught by the
            ' empty Catch, so the caller gets Nothing with no message, the same as for no row.
            Read_GEWERKE_VBK = xGEWERKE

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Replaces each double quote with a single quote in every string column the insert and
    ''' Update_GEWERKE bind. Example: a description with a double-quoted word ends up with single
    ''' quotes around it. The object is changed in place, and callers ignore the returned reference.
    ''' </summary>
    Private Function Replace_Az(mGEWERKE) As GEWERKE
        ' The parameter is untyped, so these are late-bound property reads and writes on the
        ' passed object.
        mGEWERKE.GEWbaulos = Replace(mGEWERKE.GEWbaulos, """", "'")
        mGEWERKE.GEWgewgruppe = Replace(mGEWERKE.GEWgewgruppe, """", "'")
        mGEWERKE.GEWgewerknr = Replace(mGEWERKE.GEWgewerknr, """", "'")
        mGEWERKE.GEWgwvorlage = Replace(mGEWERKE.GEWgwvorlage, """", "'")
        mGEWERKE.GEWnummer = Replace(mGEWERKE.GEWnummer, """", "'")
        mGEWERKE.GEWbezeichnung = Replace(mGEWERKE.GEWbezeichnung, """", "'")
        mGEWERKE.GEWberechnung = Replace(mGEWERKE.GEWberechnung, """", "'")
        mGEWERKE.GEWbemerkung = Replace(mGEWERKE.GEWbemerkung, """", "'")
        mGEWERKE.GEWkostenart = Replace(mGEWERKE.GEWkostenart, """", "'")
        mGEWERKE.GEWkonto = Replace(mGEWERKE.GEWkonto, """", "'")
        mGEWERKE.GEWkostSt = Replace(mGEWERKE.GEWkostSt, """", "'")
        mGEWERKE.GEWkostTr = Replace(mGEWERKE.GEWkostTr, """", "'")
        mGEWERKE.GEWloek = Replace(mGEWERKE.GEWloek, """", "'")
        mGEWERKE.GEWaeuser = Replace(mGEWERKE.GEWaeuser, """", "'")
        mGEWERKE.GEWeruser = Replace(mGEWERKE.GEWeruser, """", "'")
        ' Returns the same object it was given, not a copy.
        Return mGEWERKE
    End Function

    ''' <summary>
    ''' Shared lookup of one description by project number, baulos, gewgruppe and gewerknr, needing
    ''' no instance. It returns Nothing when no row matches or an error occurs.
    ''' </summary>
    Public Shared Function GetF_GEWbezeichnung(nGEWprojektnr As Long, nGEWbaulos As String, nGEWgewgruppe As String, nGEWgewerknr As String) As String
        On Error GoTo errohandle
        Dim xSelect As String
        ' Trailing semicolon included; the three ? placeholders are bound in order below.
        xSelect = "Select GEWbezeichnung from GEWERKE WHERE GEWprojektnr = " & nGEWprojektnr & " AND GEWbaulos = ?" &
                  " AND GEWgewgruppe = ?" &
                  " AND GEWgewerknr = ?;"
        Dim xCommand As New OleDb.OleDbCommand(xSelect, gCnn)
        xCommand.Parameters.AddWithValue("@GEWbaulos", If(nGEWbaulos, ""))
        xCommand.Parameters.AddWithValue("@GEWgewgruppe", If(nGEWgewgruppe, ""))
        xCommand.Parameters.AddWithValue("@GEWgewerknr", If(nGEWgewerknr, ""))
        Dim xReader As OleDb.OleDbDataReader
        xReader = xCommand.ExecuteReader()
        ' The loop body runs at most once, because it closes the reader and leaves after the first
        ' row.
        While xReader.Read()
            ' With several matching rows only the first row's description is returned.
            GetF_GEWbezeichnung = CheckDBNull(xReader.Item("GEWbezeichnung"), enumObjectType.StrType)
            xReader.Close()
            Exit Function
        End While
        xReader.Close()
        ' Reached when no row matched; the function value was never set, so it returns Nothing.
        Exit Function
' The message title names Get_GEWbezeichnung; the result on error is Nothing.
errohandle:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Get_GEWbezeichnung")
        Return Nothing
    End Function


End Class
