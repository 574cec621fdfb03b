' Holds one row of the TOPS table and reads and writes it over the shared OleDb connection gCnn; a
' row is keyed by a numeric project number together with a text unit number. Read_TOPS fills a new
' object from a row, optionally joined with contract and address data, and returns Nothing when
' the key is absent. Update_TOPS first re-reads the stored row and checks it with CheckAEDA, then
' adjusts the object and writes every column. Afterwards it may reset the unit's portal string
' through a WWW object. Insert_TOPS applies the same adjustments, while the narrower Update_*
' methods write only a few columns each. Numbers go into the SQL text through gAZ and StrFld, and
' text goes through positional ? parameters whose order must match the SQL.
Imports System.Data.OleDb
Imports GCON

''' <summary>
''' Klasse erstellt am 16.11.2020 15:07:27
''' </summary>
Public Class TOPS

#Region " Class scoped variables "

    ''' <summary>
    ''' First half of the key. Every statement in this class concatenates it into the SQL text as a
    ''' number, not as a parameter. Update_TOPS writes it back onto itself, because its WHERE clause
    ''' uses the same value.
    ''' </summary>
    Private mTOPprojektnr As Long
    ''' <summary>
    ''' Second half of the key. It is the only key part bound as an OleDb parameter. Update_TOPS
    ''' sets it in SET and also matches on it in WHERE, so it cannot change it; renaming a unit goes
    ''' through Update_TOPS_Einheit, which takes the old value separately.
    ''' </summary>
    Private mTOPeinheitennr As String
    Private mTOPbaulos As String
    ''' <summary>
    ''' Read_TOPS substitutes the unit number when the stored value is empty, so a loaded object
    ''' holds an empty value here only when the unit number is empty as well.
    ''' </summary>
    Private mTOPparifizierung As String
    Private mTOPbezeichnung As String
    Private mTOPeinheitenart As String
    Private mTOPgeschoss As String
    Private mTOPzimmer As Decimal
    ''' <summary>
    ''' A Long, so in the SQL text it appears as plain digits between gAZ, without StrFld.
    ''' </summary>
    Private mTOPnutzwert As Long
    Private mTOPgrundbuchsanteil As Decimal
    Private mTOPwohnflaeche As Decimal
    Private mTOPnutzflaeche As Decimal
    Private mTOPterasse As Decimal
    Private mTOPterrbox As Decimal
    Private mTOPbalkon As Decimal
    Private mTOPloggia As Decimal
    Private mTOPgarten As Decimal
    Private mTOPkellerabteil As Decimal
    Private mTOPsonstflaeche As String
    ''' <summary>
    ''' Numeric companion of the text field mTOPsonstflaeche; it goes through StrFld like the other
    ''' areas.
    ''' </summary>
    Private mTOPsonstige As Decimal
    Private mTOPvkpreisbrutto As Decimal
    Private mTOPvkpreisnetto As Decimal
    ''' <summary>
    ''' The IST prices take part in a rule in Insert_TOPS, Update_TOPS and Update_TOPS_VKist: when
    ''' gCustOpt11 is neither "1" nor "2", they are copied over the SOL prices before saving.
    ''' </summary>
    Private mTOPvkISTbrutto As Decimal
    Private mTOPvkISTnetto As Decimal
    ''' <summary>
    ''' Free-text remark next to the gross prices. It is bound as a ? parameter, unlike the decimal
    ''' prices, which are concatenated.
    ''' </summary>
    Private mTOPvkbembrutto As String
    Private mTOPvkbemnetto As String
    ''' <summary>
    ''' Stored as Boolean but exposed through the Integer property TOPwbf. Assigning any nonzero
    ''' Integer makes it True, and reading it back gives -1 for True and 0 for False. That -1 or 0
    ''' is what Insert_TOPS and Update_TOPS put into the SQL text, with no gAZ around it.
    ''' </summary>
    Private mTOPwbf As Boolean
    ''' <summary>
    ''' Only Update_TOPS_Wbf writes this column on its own; the full insert and update write it
    ''' along with everything else.
    ''' </summary>
    Private mTOPwbfauto As Decimal
    Private mTOPwbfB As Decimal
    ''' <summary>
    ''' Update_TOPS treats the value "4" specially, together with TOPweb and TOPmiete, when
    ''' PARWWW.x6 is not "J"; see the check there.
    ''' </summary>
    Private mTOPehstatus As String
    ''' <summary>
    ''' Bound as a parameter by Insert_TOPS, Update_TOPS and Update_TOPS_Status, but not passed
    ''' through Replace_Az.
    ''' </summary>
    Private mTOPehstatus2 As String
    Private mTOPeinheitennrTG As String
    Private mTOPeinheitennrKE As String
    Private mTOPobjektart As String
    Private mTOPobjektKurz As String
    Private mTOPobjekt As String
    Private mTOPregion As String
    ''' <summary>
    ''' Written both by the full update and by Update_TOPS_Status and Update_TOPS_Mietwerte. A
    ''' default 0 on a partly filled object therefore overwrites a stored number.
    ''' </summary>
    Private mTOPvkadnr As Long
    Private mTOPvkadnr2 As Long
    Private mTOPland As String
    Private mTOPplz As String
    Private mTOPort As String
    ''' <summary>
    ''' Boolean behind the Integer property TOPweb, with the same -1/0 conversion as mTOPwbf.
    ''' Update_TOPS may clear it before saving, and a cleared value triggers the WWW portal reset.
    ''' </summary>
    Private mTOPweb As Boolean
    ''' <summary>
    ''' Boolean behind the Integer property TOPmiete. A value of 0 is one of the conditions for
    ''' Update_TOPS to clear TOPweb on status "4".
    ''' </summary>
    Private mTOPmiete As Boolean
    Private mTOPschluessel As String
    Private mTOPausstattung As String
    Private mTOPmieteN As Decimal
    Private mTOPmieteMwstP As Decimal
    Private mTOPmieteB As Decimal
    Private mTOPbkN As Decimal
    Private mTOPbkMwstP As Decimal
    Private mTOPbkB As Decimal
    Private mTOPausrichtung As String
    ''' <summary>
    ''' A Long here, while the project-level m_PJuegabe is a Date; the two are not converted into
    ''' each other anywhere in this class.
    ''' </summary>
    Private mTOPuegabe As Long
    Private mTOPkostst As String
    Private mTOPstrasse As String
    Private mTOPhnr As String
    Private mTOPtgsuv As String
    ''' <summary>
    ''' Insert_TOPS and Update_TOPS keep only "*" or "A". Any other value, including an empty one or
    ''' Nothing, becomes a single space before saving. For example, "X" is saved as " ".
    ''' </summary>
    Private mTOPloek As String
    ''' <summary>
    ''' Read_TOPS loads it, and Update_TOPS passes the caller's copy to CheckAEDA against the stored
    ''' one. Insert_TOPS and Update_TOPS store Now in the database but leave this field on the
    ''' object as it was.
    ''' </summary>
    Private mTOPaeda As Date
    ''' <summary>
    ''' Neither Insert_TOPS nor Update_TOPS saves this field from the object; both store gWinUser
    ''' instead.
    ''' </summary>
    Private mTOPaeuser As String
    ''' <summary>
    ''' Insert_TOPS stores Now for the creation date regardless of this field. Update_TOPS writes
    ''' this field back as it is, so an object that was not loaded by Read_TOPS would carry the
    ''' default date into the row.
    ''' </summary>
    Private mTOPerda As Date
    ''' <summary>
    ''' Insert_TOPS stores gWinUser here. Update_TOPS writes the object's value back through a
    ''' parameter.
    ''' </summary>
    Private mTOPeruser As String
    ''' <summary>
    ''' The fields from here through m_PJprojektart are reachable only through their properties. No
    ''' method in this class loads or saves them, so they hold whatever a caller assigns.
    ''' </summary>
    Private m_PJname As String
    Private m_PJkurzzeichen As String
    Private m_PJmandant As String
    Private m_PJbereich As String
    Private m_PJland As String
    Private m_PJwbf As Decimal
    Private m_PJwbfmax As Decimal
    Private m_PJwbffix As Decimal
    Private m_PJustproz As Decimal
    Private m_PJprojektstatus As String
    Private m_PJuegabe As Date
    Private m_PJweb As Boolean
    Private m_PJprojektart As String
    ''' <summary>
    ''' The contract fields m_KVKvertragsnr through m_KVKwbf, and m_KVKadnr and m_KVKadnr2 further
    ''' down, are filled only by Read_TOPS with a non-empty nJoin. m_KVKfreikonv is not filled
    ''' there.
    ''' </summary>
    Private m_KVKvertragsnr As Long
    Private m_KVKsteuertyp As String
    Private m_KVKunterschrift As Date
    Private m_KVKdatum As Date
    Private m_KVKuebergabe As Date
    Private m_KVKwbf As String
    Private m_KVKfreikonv As String
    ''' <summary>
    ''' m_ADsube and m_ADsprache are not filled by any method shown in this class.
    ''' </summary>
    Private m_ADsube As String
    Private m_ADsprache As String
    ''' <summary>
    ''' Filled by the joined Read_TOPS from the alias AD1sube, the buyer address linked through
    ''' KVKadnr. m_ADsube2 comes from AD2sube through KVKadnr2.
    ''' </summary>
    Private m_ADsube1 As String
    Private m_ADsube2 As String
    ''' <summary>
    ''' m_ADsube3 to m_ADsube5 are only set and read through their properties.
    ''' </summary>
    Private m_ADsube3 As String
    Private m_ADsube4 As String
    Private m_ADsube5 As String
    ''' <summary>
    ''' Caller-assigned extra unit types; no query in this class touches them.
    ''' </summary>
    Private m_TOPeinheitenart3 As String
    Private m_TOPeinheitenart4 As String
    ''' <summary>
    ''' The MOD, ZUB and SOL price pairs sit beside the list and IST prices. The full insert and
    ''' update write all of them, and Update_TOPS_VKist writes MOD, IST and SOL only.
    ''' </summary>
    Private mTOPvkMODbrutto As Decimal
    Private mTOPvkMODnetto As Decimal
    Private mTOPvkZUBbrutto As Decimal
    Private mTOPvkZUBnetto As Decimal
    ''' <summary>
    ''' Overwritten from the IST values before saving unless gCustOpt11 is "1" or "2", so in that
    ''' setting any SOL value a caller assigns is lost.
    ''' </summary>
    Private mTOPvkSOLbrutto As Decimal
    Private mTOPvkSOLnetto As Decimal
    ''' <summary>
    ''' The fields from m_WWsort to m_WWhaus, including m_BLanschrift, are carried for callers only.
    ''' Update_TOPS uses its own WWW object for the portal reset, not these fields.
    ''' </summary>
    Private m_WWsort As Long
    Private m_WWtext1 As String
    Private m_WWtext3 As String
    Private m_WWportale As String
    Private m_WWvktopz As Decimal
    Private m_WWvktop As String
    Private m_BLanschrift As String
    Private m_WWhaus As String
    ''' <summary>
    ''' Saved and loaded like mTOPausstattung, but Replace_Az does not touch it.
    ''' </summary>
    Private mTOPausführung As String
    Private mTOPparkett As Decimal
    Private mTOPfliesenb As Decimal
    Private mTOPfliesenw As Decimal
    ''' <summary>
    ''' The fixture counts from here to mTOPduschen are Longs concatenated as digits between gAZ.
    ''' </summary>
    Private mTOPtüren As Long
    Private mTOPbäder As Long
    Private mTOPwannen As Long
    Private mTOPwc As Long
    Private mTOPwcraum As Long
    Private mTOPduschen As Long
    ''' <summary>
    ''' A Decimal that goes through StrFld. The matching class text mTOPhwbklasse is a ? parameter.
    ''' </summary>
    Private mTOPhwbwert As Decimal
    Private mTOPhwbklasse As String
    ''' <summary>
    ''' Filled from KVERTRAG.KVKadnr and KVKadnr2 by the joined Read_TOPS; these are also the join
    ''' keys for the two address aliases.
    ''' </summary>
    Private m_KVKadnr As Long
    Private m_KVKadnr2 As Long
    ''' <summary>
    ''' Not loaded by any query in this class.
    ''' </summary>
    Private m_ADemail1 As String
    ''' <summary>
    ''' A Double, while Read_TOPS converts the column with TypeDecimal; the result is widened to
    ''' Double on assignment.
    ''' </summary>
    Private mTOPrzrate As Double
    ''' <summary>
    ''' Saved and loaded as text through a parameter; Replace_Az does not change it.
    ''' </summary>
    Private mTOPbaueinheit As String

#End Region

#Region " Class Sub-New "

    ''' <summary>
    ''' Neue Instanze von TOP
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region " Delete_TOP "

    ''' <summary>
    ''' Löscht einen Records von TOPS, wenn ein Fehler beim holen des records auftritt wird False zurück gegeben
    ''' </summary>
    ''' <param name="mTOP">Die zu löschenden TOPS-Daten</param>
    Function Delete_TOPS(ByVal mTOP) As Boolean

        ' Any run-time error jumps to ErrorHandler, which shows number and text and returns False.
        ' This includes a failed member lookup on the untyped mTOP.
        On Error GoTo ErrorHandler

        Dim myCommand As OleDbCommand
        Dim mySQL As String

        ' mTOP has no declared type, so TOPprojektnr and TOPeinheitennr are resolved at run time
        ' and any object exposing them works. For example, project 12 and unit "B7" give "DELETE
        ' FROM TOPS WHERE TOPprojektnr = 12 AND TOPeinheitennr = ?" with "B7" bound to the
        ' placeholder.
        mySQL = "DELETE FROM TOPS WHERE TOPprojektnr = " & mTOP.TOPprojektnr & " AND TOPeinheitennr = ?"
        myCommand = New OleDbCommand(mySQL, gCnn)
        ' If(..., "") turns Nothing into an empty string, so the parameter always holds a string.
        ' A unit number of Nothing then matches rows whose unit number is empty.
        myCommand.Parameters.AddWithValue("?", If(mTOP.TOPeinheitennr, ""))

        ' OleCommand executes the statement under the name "TOPS". Its False is passed on
        ' directly, without a message from this method.
        If Not OleCommand(myCommand, "TOPS") Then Return False

        Return True

ErrorHandler:
        ' Err still holds the failure that triggered the jump, so its number and description end
        ' up in the message box.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_TOPS")
        Return False

    End Function

#End Region

#Region " Update_TOP "
    ''' <summary>
    ''' Ändert die Daten eines TOPS-Records, wenn ein Fehler beim holen des records auftritt wird False zurück gegeben
    ''' </summary>
    ''' <param name="mTOP">Die zu ändernden TOPS-Daten</param>
    Function Update_TOPS(ByVal mTOP As TOPS) As Boolean

        ' The command is built only after the change check and the object adjustments below,
        ' because those adjustments change the values it concatenates and binds.
        Dim myCommand As OleDbCommand
        Dim mySQL As String
        ' Serves only to call Read_TOPS. The result replaces it with the stored row, or with
        ' Nothing when the key is not found.
        Dim myAktTOP As New TOPS
        ' Becomes True when the unit ends up with TOPweb 0. After a successful update it triggers
        ' resetting the unit's portal string in the WWW table.
        Dim bWWW As Boolean

        ' From here on, every error, including a failed re-read, ends in the message box and a
        ' False result.
        On Error GoTo ErrorHandler

        'Prüfen ob Daten verändert wurden
        myAktTOP = myAktTOP.Read_TOPS(mTOP.TOPprojektnr, mTOP.TOPeinheitennr, "")
        ' Reads the current row with no join and hands its stored TOPaeda and the caller's TOPaeda
        ' to CheckAEDA; on False nothing is written. When the key is missing, Read_TOPS returns
        ' Nothing and reading the field raises an error that ErrorHandler reports.
        If Not CheckAEDA(myAktTOP.mTOPaeda, mTOP.TOPaeda) Then Return False

        'Sperre / Elektronisch unterschrieben 
        If mTOP.TOPloek <> "*" And mTOP.TOPloek <> "A" Then mTOP.TOPloek = " "

        ' After the lock normalization above, a unit with status "4" that is on the web but not
        ' for rent is taken off the web unless PARWWW.x6 is "J". For example, x6 "N", status "4",
        ' TOPweb -1 and TOPmiete 0 give bWWW True and TOPweb 0. With x6 "J" the same input keeps
        ' TOPweb -1.
        If PARWWW.x6 <> "J" Then
            'Verfügbare Einheiten 
            If mTOP.TOPehstatus = "4" And mTOP.TOPweb = True And mTOP.TOPmiete = False Then
                ' Setting bWWW here and again in the TOPweb = 0 check below leads to the same
                ' result, because both arise from TOPweb ending as 0.
                bWWW = True
                ' The cleared flag is what the UPDATE writes, so the row is saved as not shown on
                ' the web. The caller's object also keeps the new value.
                mTOP.TOPweb = False
            End If
        End If

        'Web / Homepage WWW manuell zu aktualisieren
        If mTOP.TOPweb = False Then bWWW = True

        'Kürzel ersetzen: " --> '
        Replace_Az(mTOP)

        ' After Replace_Az, when gCustOpt11 is neither "1" nor "2", the SOL prices are overwritten
        ' with the IST prices. For example, gCustOpt11 "0", IST gross 360000 and SOL gross 350000
        ' save SOL gross as 360000. The caller's object is changed too.
        If gCustOpt11 <> "1" And gCustOpt11 <> "2" Then
            mTOP.TOPvkSOLbrutto = mTOP.TOPvkISTbrutto
            mTOP.TOPvkSOLnetto = mTOP.TOPvkISTnetto
        End If

        ' Decimals go through StrFld, and Longs as plain digits, each between gAZ. TOPwbf, TOPweb
        ' and TOPmiete are concatenated bare as -1 or 0. Text columns are ? placeholders: 33 in
        ' SET and one in WHERE. TOPaeda gets Now and TOPaeuser gets gWinUser, while TOPerda and
        ' TOPeruser are written back from the object.
        mySQL = "UPDATE TOPS set " & _
                "TOPprojektnr = " & gAZ & mTOP.TOPprojektnr & gAZ & ", " & _
                "TOPeinheitennr = ?, " & _
                "TOPbaulos = ?, " & _
                "TOPparifizierung = ?, " & _
                "TOPbezeichnung = ?, " & _
                "TOPeinheitenart = ?, " & _
                "TOPgeschoss = ?, " & _
                "TOPzimmer = " & gAZ & StrFld(mTOP.TOPzimmer) & gAZ & ", " & _
                "TOPnutzwert = " & gAZ & mTOP.TOPnutzwert & gAZ & ", " & _
                "TOPgrundbuchsanteil = " & gAZ & StrFld(mTOP.TOPgrundbuchsanteil) & gAZ & ", " & _
                "TOPwohnflaeche = " & gAZ & StrFld(mTOP.TOPwohnflaeche) & gAZ & ", " & _
                "TOPnutzflaeche = " & gAZ & StrFld(mTOP.TOPnutzflaeche) & gAZ & ", " & _
                "TOPterasse = " & gAZ & StrFld(mTOP.TOPterasse) & gAZ & ", " & _
                "TOPterrbox = " & gAZ & StrFld(mTOP.TOPterrbox) & gAZ & ", " & _
                "TOPbalkon = " & gAZ & StrFld(mTOP.TOPbalkon) & gAZ & ", " & _
                "TOPloggia = " & gAZ & StrFld(mTOP.TOPloggia) & gAZ & ", " & _
                "TOPgarten = " & gAZ & StrFld(mTOP.TOPgarten) & gAZ & ", " & _
                "TOPkellerabteil = " & gAZ & StrFld(mTOP.TOPkellerabteil) & gAZ & ", " & _
                "TOPsonstflaeche = ?, " & _
                "TOPsonstige = " & gAZ & StrFld(mTOP.TOPsonstige) & gAZ & ", " & _
                "TOPvkpreisbrutto = " & gAZ & StrFld(mTOP.TOPvkpreisbrutto) & gAZ & ", " & _
                "TOPvkMODbrutto = " & gAZ & StrFld(mTOP.TOPvkMODbrutto) & gAZ & ", " & _
                "TOPvkSOLbrutto = " & gAZ & StrFld(mTOP.TOPvkSOLbrutto) & gAZ & ", " & _
                "TOPvkISTbrutto = " & gAZ & StrFld(mTOP.TOPvkISTbrutto) & gAZ & ", " & _
                "TOPvkZUBbrutto = " & gAZ & StrFld(mTOP.TOPvkZUBbrutto) & gAZ & ", " & _
                "TOPvkbembrutto = ?, " & _
                "TOPvkpreisnetto = " & gAZ & StrFld(mTOP.TOPvkpreisnetto) & gAZ & ", " & _
                "TOPvkMODnetto = " & gAZ & StrFld(mTOP.TOPvkMODnetto) & gAZ & ", " & _
                "TOPvkSOLnetto = " & gAZ & StrFld(mTOP.TOPvkSOLnetto) & gAZ & ", " & _
                "TOPvkISTnetto = " & gAZ & StrFld(mTOP.TOPvkISTnetto) & gAZ & ", " & _
                "TOPvkZUBnetto = " & gAZ & StrFld(mTOP.TOPvkZUBnetto) & gAZ & ", " & _
                "TOPvkbemnetto = ?, " & _
                "TOPwbf = " & mTOP.TOPwbf & ", " & _
                "TOPwbfauto = " & gAZ & StrFld(mTOP.TOPwbfauto) & gAZ & ", " & _
                "TOPwbfB = " & gAZ & StrFld(mTOP.TOPwbfB) & gAZ & ", " & _
                "TOPrzrate = " & gAZ & StrFld(mTOP.TOPrzrate) & gAZ & ", " & _
                "TOPehstatus = ?, " & _
                "TOPehstatus2 = ?, " & _
                "TOPeinheitennrTG = ?, " & _
                "TOPeinheitennrKE = ?, " & _
                "TOPobjektart = ?, " & _
                "TOPobjektKurz = ?, " & _
                "TOPobjekt = ?, " & _
                "TOPregion = ?, " & _
                "TOPvkadnr = " & gAZ & mTOP.TOPvkadnr & gAZ & ", " & _
                "TOPvkadnr2 = " & gAZ & mTOP.TOPvkadnr2 & gAZ & ", " & _
                "TOPland = ?, " & _
                "TOPplz = ?, " & _
                "TOPort = ?, " & _
                "TOPweb = " & mTOP.TOPweb & ", " & _
                "TOPmiete = " & mTOP.TOPmiete & ", " & _
                "TOPschluessel = ?, " & _
                "TOPausstattung = ?, " & _
                "TOPausführung = ?, " & _
                "TOPmieteN = " & gAZ & StrFld(mTOP.TOPmieteN) & gAZ & ", " & _
                "TOPmieteMwstP = " & gAZ & StrFld(mTOP.TOPmieteMwstP) & gAZ & ", " & _
                "TOPmieteB = " & gAZ & StrFld(mTOP.TOPmieteB) & gAZ & ", " & _
                "TOPbkN = " & gAZ & StrFld(mTOP.TOPbkN) & gAZ & ", " & _
                "TOPbkMwstP = " & gAZ & StrFld(mTOP.TOPbkMwstP) & gAZ & ", " & _
                "TOPbkB = " & gAZ & StrFld(mTOP.TOPbkB) & gAZ & ", " & _
                "TOPausrichtung = ?, " & _
                "TOPuegabe = " & gAZ & mTOP.TOPuegabe & gAZ & ", " & _
                "TOPkostst = ?, " & _
                "TOPstrasse = ?, " & _
                "TOPhnr = ?, " & _
                "TOPtgsuv = ?, " & _
                "TOPparkett = " & gAZ & StrFld(mTOP.TOPparkett) & gAZ & ", " & _
                "TOPfliesenb = " & gAZ & StrFld(mTOP.TOPfliesenb) & gAZ & ", " & _
                "TOPfliesenw = " & gAZ & StrFld(mTOP.TOPfliesenw) & gAZ & ", " & _
                "TOPtüren = " & gAZ & mTOP.TOPtüren & gAZ & ", " & _
                "TOPbäder = " & gAZ & mTOP.TOPbäder & gAZ & ", " & _
                "TOPwannen = " & gAZ & mTOP.TOPwannen & gAZ & ", " & _
                "TOPwc = " & gAZ & mTOP.TOPwc & gAZ & ", " & _
                "TOPwcraum = " & gAZ & mTOP.TOPwcraum & gAZ & ", " & _
                "TOPduschen = " & gAZ & mTOP.TOPduschen & gAZ & ", " & _
                "TOPhwbwert = " & gAZ & StrFld(mTOP.TOPhwbwert) & gAZ & ", " & _
                "TOPhwbklasse = ?, " & _
                "TOPbaueinheit = ?, " & _
                "TOPloek = ?, " & _
                "TOPaeda = " & gAZ & Now & gAZ & ", " & _
                "TOPaeuser = ?, " & _
                "TOPerda = " & gAZ & mTOP.TOPerda & gAZ & ", " & _
                "TOPeruser = ? " & _
                " WHERE TOPprojektnr = " & mTOP.TOPprojektnr & " AND TOPeinheitennr = ?"

        ' The command runs on the shared connection gCnn, so that connection must be open before
        ' this method is called.
        myCommand = New OleDbCommand(mySQL, gCnn)
        ' OleDb binds ? by position and ignores parameter names. This list must therefore follow
        ' the placeholders in the SQL above exactly, starting with TOPeinheitennr in SET. Adding
        ' or moving a text column needs the same change in both places.
        AddTextParameter(myCommand, mTOP.TOPeinheitennr)
        AddTextParameter(myCommand, mTOP.TOPbaulos)
        AddTextParameter(myCommand, mTOP.TOPparifizierung)
        AddTextParameter(myCommand, mTOP.TOPbezeichnung)
        AddTextParameter(myCommand, mTOP.TOPeinheitenart)
        AddTextParameter(myCommand, mTOP.TOPgeschoss)
        ' TOPsonstflaeche is the seventh placeholder, because the numeric columns between
        ' TOPgeschoss and it are concatenated and take no parameter.
        AddTextParameter(myCommand, mTOP.TOPsonstflaeche)
        AddTextParameter(myCommand, mTOP.TOPvkbembrutto)
        AddTextParameter(myCommand, mTOP.TOPvkbemnetto)
        AddTextParameter(myCommand, mTOP.TOPehstatus)
        AddTextParameter(myCommand, mTOP.TOPehstatus2)
        AddTextParameter(myCommand, mTOP.TOPeinheitennrTG)
        AddTextParameter(myCommand, mTOP.TOPeinheitennrKE)
        AddTextParameter(myCommand, mTOP.TOPobjektart)
        AddTextParameter(myCommand, mTOP.TOPobjektKurz)
        AddTextParameter(myCommand, mTOP.TOPobjekt)
        AddTextParameter(myCommand, mTOP.TOPregion)
        AddTextParameter(myCommand, mTOP.TOPland)
        AddTextParameter(myCommand, mTOP.TOPplz)
        AddTextParameter(myCommand, mTOP.TOPort)
        AddTextParameter(myCommand, mTOP.TOPschluessel)
        AddTextParameter(myCommand, mTOP.TOPausstattung)
        ' TOPausführung follows TOPausstattung here just as it does in the SET list.
        ' TOPausrichtung comes next because the rent and operating-cost values in between are
        ' concatenated.
        AddTextParameter(myCommand, mTOP.TOPausführung)
        AddTextParameter(myCommand, mTOP.TOPausrichtung)
        AddTextParameter(myCommand, mTOP.TOPkostst)
        AddTextParameter(myCommand, mTOP.TOPstrasse)
        AddTextParameter(myCommand, mTOP.TOPhnr)
        AddTextParameter(myCommand, mTOP.TOPtgsuv)
        AddTextParameter(myCommand, mTOP.TOPhwbklasse)
        AddTextParameter(myCommand, mTOP.TOPbaueinheit)
        AddTextParameter(myCommand, mTOP.TOPloek)
        ' This binds TOPaeuser, so the row always records the current Windows user as its last
        ' editor, whatever the object holds.
        AddTextParameter(myCommand, gWinUser)
        ' TOPeruser is taken from the object, so the original creator survives an update only if
        ' the object was loaded from the row.
        AddTextParameter(myCommand, mTOP.TOPeruser)
        ' The 34th and last parameter fills the ? in WHERE. It is the same unit number as the
        ' first one, so the row keeps its key.
        myCommand.Parameters.AddWithValue("?", If(mTOP.TOPeinheitennr, ""))

        ' When the UPDATE fails, the method returns before the WWW reset, so the portal string
        ' changes only after the row was saved.
        If Not OleCommand(myCommand, "TOPS") Then Return False

        ' True whenever TOPweb was 0 after the adjustments, whether the caller set it so or it was
        ' cleared for status "4".
        If bWWW Then
            ' Only project number, unit number and the portal string are set on the new WWW object
            ' before it is passed to its own Update_WWW_Portale.
            Dim mWWW As New WWW
            mWWW.WWprojektnr = mTOP.TOPprojektnr
            mWWW.WWeinheitennr = mTOP.TOPeinheitennr
            ' The same all-zero twenty-character string that Update_TOPS_Web_Ganzes_Projekt writes
            ' for a whole project.
            mWWW.WWportale = "00000000000000000000"
            ' Its result is not checked, so Update_TOPS returns True once the TOPS row is saved,
            ' even if this call reports a failure.
            mWWW.Update_WWW_Portale(mWWW)
        End If

        ' Reached only when the change check passed and the UPDATE succeeded.
        Return True

ErrorHandler:
        ' Errors from the re-read, the change check, the UPDATE or the WWW call all end here with
        ' False.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update TOP")
        Return False

    End Function

    ''' <summary>
    ''' Ändert EinheitenNummer eines TOPS-Records, wenn ein Fehler beim holen des records auftritt wird False zurück gegeben
    ''' </summary>
    ''' <param name="mTOP">Die zu ändernden TOPS-Daten</param>
    Function Update_TOPS_Einheit(ByVal mTOP As TOPS, ByVal nEinheitAlt As String) As Boolean

        ' Unlike Update_TOPS, this method runs no change check and no Replace_Az, and it does not
        ' stamp TOPaeda or TOPaeuser.
        Dim myCommand As OleDbCommand
        Dim mySQL As String
        ' Not used for a re-read in this method.
        Dim myAktTOP As New TOPS

        ' Any error leads to the message box and a False result.
        On Error GoTo ErrorHandler

        ' The new unit number goes in SET and the old one in WHERE. For example, project 12,
        ' nEinheitAlt "3" and mTOP.TOPeinheitennr "3a" turn row (12, "3") into (12, "3a"). Only
        ' the TOPS row is changed here.
        mySQL = "UPDATE TOPS set " & _
                "TOPeinheitennr = ? " & _
                " WHERE TOPprojektnr = " & mTOP.TOPprojektnr & " AND TOPeinheitennr = ?"

        ' The statement is built from the project number and two placeholders, so two parameters
        ' follow.
        myCommand = New OleDbCommand(mySQL, gCnn)
        ' The new number is bound first, because the ? in SET comes before the ? in WHERE.
        AddTextParameter(myCommand, mTOP.TOPeinheitennr)
        ' The old number is bound second; Nothing becomes an empty string, as in the other key
        ' lookups.
        myCommand.Parameters.AddWithValue("?", If(nEinheitAlt, ""))

        ' The OleCommand result is the only success signal, and its False is returned as is.
        If Not OleCommand(myCommand, "TOPS") Then Return False

        Return True

ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update TOP_Einheit")
        Return False

    End Function

    ''' <summary>
    ''' Ändert den istVK-Preis einer Einheit der Datei TOPS
    ''' </summary>
    ''' <param name="mTOP">Die zu ändernden TOPS-Daten</param>
    Function Update_TOPS_VKist(ByVal mTOP As TOPS) As Boolean

        ' Writes only the six MOD, IST and SOL price columns. The list prices, ZUB prices and all
        ' other columns stay as stored.
        Dim myCommand As OleDbCommand
        Dim mySQL As String

        ' Not used by this method.
        Dim myAktTOP As New TOPS

        On Error GoTo ErrorHandler

        ' The same SOL rule as in Insert_TOPS and Update_TOPS, so SOL stays equal to IST unless
        ' gCustOpt11 is "1" or "2". The caller's object is changed as well.
        If gCustOpt11 <> "1" And gCustOpt11 <> "2" Then
            mTOP.TOPvkSOLbrutto = mTOP.TOPvkISTbrutto
            mTOP.TOPvkSOLnetto = mTOP.TOPvkISTnetto
        End If

        ' Every value except the unit number is concatenated through StrFld and gAZ, so only one
        ' parameter is bound. No change check is made and TOPaeda is not stamped.
        mySQL = "UPDATE TOPS set " & _
                "TOPvkMODnetto = " & gAZ & StrFld(mTOP.TOPvkMODnetto) & gAZ & ", " & _
                "TOPvkMODbrutto = " & gAZ & StrFld(mTOP.TOPvkMODbrutto) & gAZ & ", " & _
                "TOPvkISTnetto = " & gAZ & StrFld(mTOP.TOPvkISTnetto) & gAZ & ", " & _
                "TOPvkISTbrutto = " & gAZ & StrFld(mTOP.TOPvkISTbrutto) & gAZ & ", " & _
                "TOPvkSOLnetto = " & gAZ & StrFld(mTOP.TOPvkSOLnetto) & gAZ & ", " & _
                "TOPvkSOLbrutto = " & gAZ & StrFld(mTOP.TOPvkSOLbrutto) & gAZ & _
                " WHERE TOPprojektnr = " & mTOP.TOPprojektnr & " AND TOPeinheitennr = ?"

        myCommand = New OleDbCommand(mySQL, gCnn)
        ' The single parameter fills the unit-number ? in WHERE.
        myCommand.Parameters.AddWithValue("?", If(mTOP.TOPeinheitennr, ""))

        ' Success depends only on OleCommand.
        If Not OleCommand(myCommand, "TOPS") Then Return False

        Return True

ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update TOP_VKBrutto")
        Return False

    End Function

    ''' <summary>
    ''' Ändert die Status-Nummer einer Einheit der Datei TOPS
    ''' </summary>
    ''' <param name="mTOP">Die zu ändernden TOPS-Daten</param>
    Function Update_TOPS_Status(ByVal mTOP As TOPS) As Boolean

        ' Writes the two address numbers and the two status texts of one unit, and nothing else.
        Dim myCommand As OleDbCommand
        Dim mySQL As String

        ' Not used by this method.
        Dim myAktTOP As New TOPS

        On Error GoTo ErrorHandler

        ' Both address numbers are always written, so an object whose TOPvkadnr fields were never
        ' set stores 0 in them.
        mySQL = "UPDATE TOPS set " & _
                "TOPvkadnr = " & gAZ & mTOP.TOPvkadnr & gAZ & ", " & _
                "TOPvkadnr2 = " & gAZ & mTOP.TOPvkadnr2 & gAZ & ", " & _
                "TOPehstatus = ?, " & _
                "TOPehstatus2 = ? " & _
                " WHERE TOPprojektnr = " & mTOP.TOPprojektnr & " AND TOPeinheitennr = ?"

        myCommand = New OleDbCommand(mySQL, gCnn)
        ' Parameter order follows the placeholders: TOPehstatus, then TOPehstatus2, then the unit
        ' number in WHERE.
        AddTextParameter(myCommand, mTOP.TOPehstatus)
        AddTextParameter(myCommand, mTOP.TOPehstatus2)
        ' The key parameter comes last because the WHERE ? is the last placeholder.
        myCommand.Parameters.AddWithValue("?", If(mTOP.TOPeinheitennr, ""))

        ' Success depends only on OleCommand.
        If Not OleCommand(myCommand, "TOPS") Then Return False

        Return True

ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update TOP_Status")
        Return False

    End Function

    ''' <summary>
    ''' Ändert die web / homepage-Marker in einer Einheit der Datei TOPS
    ''' </summary>
    ''' <param name="mTOP">Die zu ändernden TOPS-Daten</param>
    Function Update_TOPS_Web(ByVal mTOP As TOPS) As Boolean

        ' Writes only TOPweb. Unlike Update_TOPS, this method does not reset the unit's WWW portal
        ' string.
        Dim myCommand As OleDbCommand
        Dim mySQL As String

        ' Not used by this method.
        Dim myAktTOP As New TOPS

        On Error GoTo ErrorHandler

        ' TOPweb is concatenated as the Integer property value: -1 for a unit on the web, 0
        ' otherwise.
        mySQL = "UPDATE TOPS set " & _
                "TOPweb = " & mTOP.TOPweb & " " & _
                " WHERE TOPprojektnr = " & mTOP.TOPprojektnr & " AND TOPeinheitennr = ?"

        myCommand = New OleDbCommand(mySQL, gCnn)
        ' The unit number is the only bound value.
        myCommand.Parameters.AddWithValue("?", If(mTOP.TOPeinheitennr, ""))

        ' Success depends only on OleCommand.
        If Not OleCommand(myCommand, "TOPS") Then Return False

        Return True

ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update TOP_Web")
        Return False

    End Function

    ''' <summary>
    ''' Ändert den automatischen WBF-Wert in einer Einheit der Datei TOPS
    ''' </summary>
    ''' <param name="mTOP">Die zu ändernden TOPS-Daten</param>
    Function Update_TOPS_Wbf(ByVal mTOP As TOPS) As Boolean

        ' Writes only TOPwbfauto. The value goes into the SQL text with StrFld and gAZ, like in
        ' the other update methods.
        Dim myCommand As OleDbCommand
        ' The command is created on gCnn after the SQL text is built.
        Dim mySQL As String

        ' Not used by this method.
        Dim myAktTOP As New TOPS

        On Error GoTo ErrorHandler

        ' For example, project 12 gives "... WHERE TOPprojektnr = 12 AND TOPeinheitennr = ?", with
        ' the unit number bound next.
        mySQL = "UPDATE TOPS set " & _
                "TOPwbfauto = " & gAZ & StrFld(mTOP.TOPwbfauto) & gAZ & " " & _
                " WHERE TOPprojektnr = " & mTOP.TOPprojektnr & " AND TOPeinheitennr = ?"

        myCommand = New OleDbCommand(mySQL, gCnn)
        ' The only parameter; Nothing becomes an empty string.
        myCommand.Parameters.AddWithValue("?", If(mTOP.TOPeinheitennr, ""))

        ' Success depends only on OleCommand.
        If Not OleCommand(myCommand, "TOPS") Then Return False

        Return True

ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update TOP_Wbf")
        Return False

    End Function

    ''' <summary>
    ''' Ändert die web / homepage-Marker aller Einheiten eines Projektes in der Datei TOPS
    ''' </summary>
    ''' <param name="nProjektnr">Die zu ändernde Projektnummer</param>
    Function Update_TOPS_Web_Ganzes_Projekt(ByVal nProjektnr As Long) As Boolean

        ' Takes only a project number, and its two statements contain no placeholder.
        Dim myCommand As OleDbCommand
        Dim mySQL As String

        ' Not used by this method.
        Dim myAktTOP As New TOPS

        On Error GoTo ErrorHandler

        ' Clears TOPweb on every unit of the project in one statement. For example, nProjektnr 12
        ' gives "UPDATE TOPS set TOPweb = 0 WHERE TOPprojektnr = 12".
        mySQL = "UPDATE TOPS set " & _
                "TOPweb = 0 " & _
                "WHERE TOPprojektnr = " & nProjektnr
        myCommand = New OleDbCommand(mySQL, gCnn)
        If Not OleCommand(myCommand, "TOPS") Then Return False

        ' Resets the portal string only on WWW rows of the project whose WWart is 'T'. It is the
        ' same all-zero string that Update_TOPS writes for a single unit.
        mySQL = "UPDATE WWW set " & _
                "WWportale = '00000000000000000000' " & _
                "WHERE WWprojektnr = " & nProjektnr & " AND WWart='T'"
        myCommand = New OleDbCommand(mySQL, gCnn)
        ' The two statements run one after the other with no transaction in this code. If this one
        ' fails, the TOPS rows already have TOPweb 0 and the method returns False.
        If Not OleCommand(myCommand, "WWW") Then Return False

        Return True

ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update TOP_Web_Ganzes_Projekt")
        Return False

    End Function

    ''' <summary>
    ''' Ändert die Mietwerte einer Einheit der Datei TOPS
    ''' </summary>
    ''' <param name="mTOP">Die zu ändernden TOPS-Daten</param>
    Function Update_TOPS_Mietwerte(ByVal mTOP As TOPS) As Boolean

        ' Writes the two address numbers plus the net, tax rate and gross values for rent and
        ' operating costs (bk).
        Dim myCommand As OleDbCommand
        Dim mySQL As String

        ' Not used by this method.
        Dim myAktTOP As New TOPS

        On Error GoTo ErrorHandler

        ' All eight values are concatenated; only the unit number is bound. The address numbers
        ' are written as well, so a caller must fill them, or the stored ones become 0.
        mySQL = "UPDATE TOPS set " & _
                "TOPvkadnr = " & gAZ & mTOP.TOPvkadnr & gAZ & ", " & _
                "TOPvkadnr2 = " & gAZ & mTOP.TOPvkadnr2 & gAZ & ", " & _
                "TOPmieteN = " & gAZ & StrFld(mTOP.TOPmieteN) & gAZ & ", " & _
                "TOPmieteMwstP = " & gAZ & StrFld(mTOP.TOPmieteMwstP) & gAZ & ", " & _
                "TOPmieteB = " & gAZ & StrFld(mTOP.TOPmieteB) & gAZ & ", " & _
                "TOPbkN = " & gAZ & StrFld(mTOP.TOPbkN) & gAZ & ", " & _
                "TOPbkMwstP = " & gAZ & StrFld(mTOP.TOPbkMwstP) & gAZ & ", " & _
                "TOPbkB = " & gAZ & StrFld(mTOP.TOPbkB) & gAZ & _
                " WHERE TOPprojektnr = " & mTOP.TOPprojektnr & " AND TOPeinheitennr = ?"

        myCommand = New OleDbCommand(mySQL, gCnn)
        ' The single parameter fills the WHERE ?.
        myCommand.Parameters.AddWithValue("?", If(mTOP.TOPeinheitennr, ""))

        ' Success depends only on OleCommand.
        If Not OleCommand(myCommand, "TOPS") Then Return False

        Return True

ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update TOP_Mietwerte")
        Return False

    End Function

#End Region

#Region " Insert_TOP "

    ''' <summary>
    ''' Fügt einen Record in  TOPS ein
    ''' </summary>
    ''' <param name="mTOP">Die einzufügenden TOPS-Daten</param>
    Function Insert_TOPS(ByVal mTOP As TOPS) As Boolean

        ' ErrorHandler below tells a duplicate key apart from other errors. Before the SOL rule,
        ' the lock value is normalized and Replace_Az is applied, as in Update_TOPS.
        On Error GoTo ErrorHandler

        'Sperre / Elektronisch unterschrieben 
        If mTOP.TOPloek <> "*" And mTOP.TOPloek <> "A" Then mTOP.TOPloek = " "

        'Kürzel ersetzen: " --> '
        Replace_Az(mTOP)

        ' The same SOL rule as in Update_TOPS: unless gCustOpt11 is "1" or "2", SOL gross and net
        ' are set to the IST values before the INSERT.
        If gCustOpt11 <> "1" And gCustOpt11 <> "2" Then
            mTOP.TOPvkSOLbrutto = mTOP.TOPvkISTbrutto
            mTOP.TOPvkSOLnetto = mTOP.TOPvkISTnetto
        End If

        ' Declared after the adjustments above; the INSERT text is built from the adjusted object.
        Dim myCommand As OleDbCommand
        Dim mySQL As String

        ' The column list and the VALUES list must stay aligned position by position. The VALUES
        ' list has 33 placeholders, bound in the order below. TOPaeda and TOPerda both get Now,
        ' and TOPaeuser and TOPeruser both get gWinUser, so the object's values for these four are
        ' ignored.
        mySQL = "INSERT INTO TOPS (TOPprojektnr, TOPeinheitennr, TOPbaulos, TOPparifizierung, TOPbezeichnung, TOPeinheitenart, TOPgeschoss, TOPzimmer, " & _
                "TOPnutzwert, TOPgrundbuchsanteil, TOPwohnflaeche, TOPnutzflaeche, TOPterasse, TOPterrbox, TOPbalkon, TOPloggia, TOPgarten, " & _
                "TOPkellerabteil, TOPsonstflaeche, TOPsonstige, TOPvkpreisbrutto, TOPvkMODbrutto, TOPvkSOLbrutto, TOPvkISTbrutto, TOPvkZUBbrutto, TOPvkbembrutto, " & _
                "TOPvkpreisnetto, TOPvkMODnetto, TOPvkSOLnetto, TOPvkISTnetto, TOPvkZUBnetto, TOPvkbemnetto, " & _
                "TOPwbf, TOPwbfauto, TOPwbfB, TOPrzrate, TOPehstatus, TOPehstatus2, TOPeinheitennrTG, TOPeinheitennrKE, " & _
                "TOPobjektart, TOPobjektKurz, TOPobjekt, TOPregion, TOPvkadnr, TOPvkadnr2,TOPland, TOPplz, TOPort, TOPweb, TOPmiete, TOPschluessel, " & _
                "TOPausstattung, TOPausführung, " & _
                "TOPmieteN, TOPmieteMwstP, TOPmieteB, TOPbkN, TOPbkMwstP, TOPbkB, TOPausrichtung, " & _
                "TOPuegabe, TOPkostst, TOPstrasse, TOPhnr, TOPtgsuv, TOPparkett, TOPfliesenb, TOPfliesenw, " & _
                "TOPtüren, TOPbäder, TOPwannen, TOPwc, TOPwcraum, TOPduschen, TOPhwbwert, TOPhwbklasse, TOPbaueinheit, TOPloek, TOPaeda, TOPaeuser, TOPerda, TOPeruser) " & _
                "VALUES (" & gAZ & mTOP.TOPprojektnr & gAZ & ", ?, ?, ?, ?, ?, ?, " & gAZ & StrFld(mTOP.TOPzimmer) & gAZ & ", " & _
                gAZ & mTOP.TOPnutzwert & gAZ & ", " & gAZ & StrFld(mTOP.TOPgrundbuchsanteil) & gAZ & ", " & gAZ & StrFld(mTOP.TOPwohnflaeche) & gAZ & ", " & gAZ & StrFld(mTOP.TOPnutzflaeche) & gAZ & ", " & gAZ & StrFld(mTOP.TOPterasse) & gAZ & ", " & gAZ & StrFld(mTOP.TOPterrbox) & gAZ & ", " & gAZ & StrFld(mTOP.TOPbalkon) & gAZ & ", " & gAZ & StrFld(mTOP.TOPloggia) & gAZ & ", " & gAZ & StrFld(mTOP.TOPgarten) & gAZ & ", " & _
                gAZ & StrFld(mTOP.TOPkellerabteil) & gAZ & ", ?, " & gAZ & StrFld(mTOP.TOPsonstige) & gAZ & ", " & _
                gAZ & StrFld(mTOP.TOPvkpreisbrutto) & gAZ & ", " & gAZ & StrFld(mTOP.TOPvkMODbrutto) & gAZ & ", " & gAZ & StrFld(mTOP.TOPvkSOLbrutto) & gAZ & ", " & gAZ & StrFld(mTOP.TOPvkISTbrutto) & gAZ & ", " & gAZ & StrFld(mTOP.TOPvkZUBbrutto) & gAZ & ", ?, " & _
                gAZ & StrFld(mTOP.TOPvkpreisnetto) & gAZ & ", " & gAZ & StrFld(mTOP.TOPvkMODnetto) & gAZ & ", " & gAZ & StrFld(mTOP.TOPvkSOLnetto) & gAZ & ", " & gAZ & StrFld(mTOP.TOPvkISTnetto) & gAZ & ", " & gAZ & StrFld(mTOP.TOPvkZUBnetto) & gAZ & ", ?, " & _
                mTOP.TOPwbf & ", " & gAZ & StrFld(mTOP.TOPwbfauto) & gAZ & ", " & gAZ & StrFld(mTOP.TOPwbfB) & gAZ & ", " & gAZ & StrFld(mTOP.TOPrzrate) & gAZ & ", " & _
                "?, ?, ?, ?, " & _
                "?, ?, ?, ?, " & gAZ & mTOP.TOPvkadnr & gAZ & ", " & gAZ & mTOP.TOPvkadnr2 & gAZ & ", " & _
                "?, ?, ?, " & mTOP.TOPweb & ", " & mTOP.TOPmiete & ", ?, ?, ?, " & gAZ & StrFld(mTOP.TOPmieteN) & gAZ & ", " & _
                gAZ & StrFld(mTOP.TOPmieteMwstP) & gAZ & ", " & gAZ & StrFld(mTOP.TOPmieteB) & gAZ & ", " & gAZ & StrFld(mTOP.TOPbkN) & gAZ & ", " & gAZ & StrFld(mTOP.TOPbkMwstP) & gAZ & ", " & gAZ & StrFld(mTOP.TOPbkB) & gAZ & ", ?, " & _
                gAZ & mTOP.TOPuegabe & gAZ & ", ?, ?, ?, ?, " & gAZ & StrFld(mTOP.TOPparkett) & gAZ & ", " & gAZ & StrFld(mTOP.TOPfliesenb) & gAZ & ", " & gAZ & StrFld(mTOP.TOPfliesenw) & gAZ & ", " & _
                gAZ & mTOP.TOPtüren & gAZ & ", " & gAZ & mTOP.TOPbäder & gAZ & ", " & gAZ & mTOP.TOPwannen & gAZ & ", " & gAZ & mTOP.TOPwc & gAZ & ", " & gAZ & mTOP.TOPwcraum & gAZ & ", " & gAZ & mTOP.TOPduschen & gAZ & ", " & gAZ & StrFld(mTOP.TOPhwbwert) & gAZ & ", ?, ?, ?, " & gAZ & Now & gAZ & ", ?, " & gAZ & Now & gAZ & ", ?)"

        ' The command runs on the shared connection gCnn.
        myCommand = New OleDbCommand(mySQL, gCnn)
        ' Binding starts with the unit number because TOPprojektnr is concatenated. From here on
        ' the order must match the ? marks in the VALUES list.
        AddTextParameter(myCommand, mTOP.TOPeinheitennr)
        AddTextParameter(myCommand, mTOP.TOPbaulos)
        AddTextParameter(myCommand, mTOP.TOPparifizierung)
        AddTextParameter(myCommand, mTOP.TOPbezeichnung)
        AddTextParameter(myCommand, mTOP.TOPeinheitenart)
        AddTextParameter(myCommand, mTOP.TOPgeschoss)
        ' TOPsonstflaeche is the seventh ?, after the concatenated area values.
        AddTextParameter(myCommand, mTOP.TOPsonstflaeche)
        AddTextParameter(myCommand, mTOP.TOPvkbembrutto)
        AddTextParameter(myCommand, mTOP.TOPvkbemnetto)
        AddTextParameter(myCommand, mTOP.TOPehstatus)
        AddTextParameter(myCommand, mTOP.TOPehstatus2)
        AddTextParameter(myCommand, mTOP.TOPeinheitennrTG)
        AddTextParameter(myCommand, mTOP.TOPeinheitennrKE)
        AddTextParameter(myCommand, mTOP.TOPobjektart)
        AddTextParameter(myCommand, mTOP.TOPobjektKurz)
        AddTextParameter(myCommand, mTOP.TOPobjekt)
        AddTextParameter(myCommand, mTOP.TOPregion)
        AddTextParameter(myCommand, mTOP.TOPland)
        AddTextParameter(myCommand, mTOP.TOPplz)
        AddTextParameter(myCommand, mTOP.TOPort)
        AddTextParameter(myCommand, mTOP.TOPschluessel)
        AddTextParameter(myCommand, mTOP.TOPausstattung)
        AddTextParameter(myCommand, mTOP.TOPausführung)
        AddTextParameter(myCommand, mTOP.TOPausrichtung)
        AddTextParameter(myCommand, mTOP.TOPkostst)
        AddTextParameter(myCommand, mTOP.TOPstrasse)
        AddTextParameter(myCommand, mTOP.TOPhnr)
        AddTextParameter(myCommand, mTOP.TOPtgsuv)
        AddTextParameter(myCommand, mTOP.TOPhwbklasse)
        AddTextParameter(myCommand, mTOP.TOPbaueinheit)
        ' TOPloek is the last text column before the audit fields, already normalized to "*", "A"
        ' or " ".
        AddTextParameter(myCommand, mTOP.TOPloek)
        ' This gWinUser fills the ? for TOPaeuser, which sits between the two Now values.
        AddTextParameter(myCommand, gWinUser)
        ' The second gWinUser fills the last ?, for TOPeruser.
        AddTextParameter(myCommand, gWinUser)

        ' Success depends only on OleCommand.
        If Not OleCommand(myCommand, "TOPS") Then Return False

        Return True

ErrorHandler:
        ' DupKeyError checks the error description. When it matches, the user sees a message that
        ' a record with this key already exists.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert TOP")
            Return False
        End If

        ' Any other error is shown with its number and description; both branches return False.
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert TOP")

        Return False

    End Function

#End Region

#Region " Read_TOP "

    ''' <summary>
    ''' Gibt einen TOPS-Objekt zurück, wenn ein Fehler beim holen des records auftritt wird Nothing zurück gegeben
    ''' </summary>
    ''' <param name="nTOPprojektnr">Die gesuchtes TOPS-projektnummer</param>
    ''' <param name="nTOPeinheitennr">Die gesuchtes TOPS-einheitennummer</param>
    Function Read_TOPS(ByVal nTOPprojektnr As Long, ByVal nTOPeinheitennr As String, Optional ByVal nJoin As String = "") As TOPS

        ' Returns a new TOPS object, or Nothing both when the key is not found and when an error
        ' occurs. Only the message box tells the two cases apart.
        Dim myCommand As OleDbCommand
        Dim myReader As OleDbDataReader
        Dim mySQL As String
        ' Replaced with Nothing when the query finds no row.
        Dim myTOP As New TOPS

        ' Errors jump to ErrorHandler, which closes an open reader before reporting.
        On Error GoTo ErrorHandler

        ' nJoin is only tested for being empty; any non-empty text selects the joined query.
        If nJoin = "" Then
            ' The plain query selects every TOPS column; the project number is concatenated and
            ' the unit number bound.
            mySQL = "SELECT * FROM TOPS WHERE TOPprojektnr = " & nTOPprojektnr & " AND TOPeinheitennr = ?"
        Else
            ' LEFT JOINs keep the unit even when no contract links to it; the contract and address
            ' columns then come back as DBNull. ADRESSE appears twice, so the ADsube columns are
            ' aliased AD1sube and AD2sube. If several contracts link to one unit, several rows
            ' return and only the first is read.
            mySQL = "SELECT TOPS.*, ADRESSE1.ADsube as AD1sube, ADRESSE2.ADsube as AD2sube, KVERTRAG.KVKvertragsnr, KVERTRAG.KVKadnr, KVERTRAG.KVKadnr2, KVERTRAG.KVKsteuertyp, KVERTRAG.KVKunterschrift, KVERTRAG.KVKdatum, KVERTRAG.KVKuebergabe, KVERTRAG.KVKwbf " & _
                    "FROM ((((TOPS LEFT JOIN KVERTRAG_TOP on TOPS.TOPprojektnr = KVERTRAG_TOP.KVTprojektnr and TOPS.TOPeinheitennr = KVERTRAG_TOP.KVTeinheitennr) " & _
                    "LEFT JOIN KVERTRAG on KVERTRAG_TOP.KVTvertragsnr = KVERTRAG.KVKvertragsnr)  " & _
                    "LEFT JOIN ADRESSE as ADRESSE1 on KVERTRAG.KVKadnr = ADRESSE1.ADadnr)  " & _
                    "LEFT JOIN ADRESSE as ADRESSE2 on KVERTRAG.KVKadnr2 = ADRESSE2.ADadnr)  " & _
                    "WHERE TOPprojektnr = " & nTOPprojektnr & " AND TOPeinheitennr = ?"
        End If

        ' Both query variants have exactly one ?, so one parameter suits either.
        myCommand = New OleDbCommand(mySQL, gCnn)
        myCommand.Parameters.AddWithValue("?", If(nTOPeinheitennr, ""))
        ' The reader stays open on gCnn until it is closed below, or in ErrorHandler.
        myReader = myCommand.ExecuteReader()

        ' Moves to the first row. HasRows reports whether the result had any row at all, so the
        ' fields below are read from that first row.
        myReader.Read()

        ' When the key does not exist, no field is read and the method returns Nothing.
        If myReader.HasRows Then

            'object to TOP
            myTOP.TOPprojektnr = CheckDBNull(myReader.Item("TOPprojektnr"), enumObjectType.TypeLong)
            ' CheckDBNull converts each column according to the requested type, which lets rows
            ' with NULL columns load without an error.
            myTOP.TOPeinheitennr = CheckDBNull(myReader.Item("TOPeinheitennr"), enumObjectType.TypeString)
            myTOP.TOPbaulos = CheckDBNull(myReader.Item("TOPbaulos"), enumObjectType.TypeString)
            myTOP.TOPparifizierung = CheckDBNull(myReader.Item("TOPparifizierung"), enumObjectType.TypeString)
            ' For example, a stored empty value with unit number "5" loads as "5". Saving the
            ' object afterwards stores "5" in the row.
            If myTOP.TOPparifizierung = "" Then myTOP.TOPparifizierung = myTOP.TOPeinheitennr
            myTOP.TOPbezeichnung = CheckDBNull(myReader.Item("TOPbezeichnung"), enumObjectType.TypeString)
            myTOP.TOPeinheitenart = CheckDBNull(myReader.Item("TOPeinheitenart"), enumObjectType.TypeString)
            myTOP.TOPgeschoss = CheckDBNull(myReader.Item("TOPgeschoss"), enumObjectType.TypeString)
            myTOP.TOPzimmer = CheckDBNull(myReader.Item("TOPzimmer"), enumObjectType.TypeDecimal)
            myTOP.TOPnutzwert = CheckDBNull(myReader.Item("TOPnutzwert"), enumObjectType.TypeLong)
            myTOP.TOPgrundbuchsanteil = CheckDBNull(myReader.Item("TOPgrundbuchsanteil"), enumObjectType.TypeDecimal)
            myTOP.TOPwohnflaeche = CheckDBNull(myReader.Item("TOPwohnflaeche"), enumObjectType.TypeDecimal)
            myTOP.TOPnutzflaeche = CheckDBNull(myReader.Item("TOPnutzflaeche"), enumObjectType.TypeDecimal)
            myTOP.TOPterasse = CheckDBNull(myReader.Item("TOPterasse"), enumObjectType.TypeDecimal)
            myTOP.TOPterrbox = CheckDBNull(myReader.Item("TOPterrbox"), enumObjectType.TypeDecimal)
            myTOP.TOPbalkon = CheckDBNull(myReader.Item("TOPbalkon"), enumObjectType.TypeDecimal)
            myTOP.TOPloggia = CheckDBNull(myReader.Item("TOPloggia"), enumObjectType.TypeDecimal)
            myTOP.TOPgarten = CheckDBNull(myReader.Item("TOPgarten"), enumObjectType.TypeDecimal)
            myTOP.TOPkellerabteil = CheckDBNull(myReader.Item("TOPkellerabteil"), enumObjectType.TypeDecimal)
            myTOP.TOPsonstflaeche = CheckDBNull(myReader.Item("TOPsonstflaeche"), enumObjectType.TypeString)
            myTOP.TOPsonstige = CheckDBNull(myReader.Item("TOPsonstige"), enumObjectType.TypeDecimal)
            myTOP.TOPvkpreisbrutto = CheckDBNull(myReader.Item("TOPvkpreisbrutto"), enumObjectType.TypeDecimal)
            myTOP.TOPvkMODbrutto = CheckDBNull(myReader.Item("TOPvkMODbrutto"), enumObjectType.TypeDecimal)
            myTOP.TOPvkSOLbrutto = CheckDBNull(myReader.Item("TOPvkSOLbrutto"), enumObjectType.TypeDecimal)
            myTOP.TOPvkISTbrutto = CheckDBNull(myReader.Item("TOPvkISTbrutto"), enumObjectType.TypeDecimal)
            myTOP.TOPvkZUBbrutto = CheckDBNull(myReader.Item("TOPvkZUBbrutto"), enumObjectType.TypeDecimal)
            myTOP.TOPvkZUBnetto = CheckDBNull(myReader.Item("TOPvkZUBnetto"), enumObjectType.TypeDecimal)
            myTOP.TOPvkbembrutto = CheckDBNull(myReader.Item("TOPvkbembrutto"), enumObjectType.TypeString)
            myTOP.TOPvkpreisnetto = CheckDBNull(myReader.Item("TOPvkpreisnetto"), enumObjectType.TypeDecimal)
            myTOP.TOPvkMODnetto = CheckDBNull(myReader.Item("TOPvkMODnetto"), enumObjectType.TypeDecimal)
            myTOP.TOPvkSOLnetto = CheckDBNull(myReader.Item("TOPvkSOLnetto"), enumObjectType.TypeDecimal)
            myTOP.TOPvkISTnetto = CheckDBNull(myReader.Item("TOPvkISTnetto"), enumObjectType.TypeDecimal)
            myTOP.TOPvkbemnetto = CheckDBNull(myReader.Item("TOPvkbemnetto"), enumObjectType.TypeString)
            ' Read as an Integer and assigned through the Integer property, so the Boolean field
            ' becomes True for any nonzero value.
            myTOP.TOPwbf = CheckDBNull(myReader.Item("TOPwbf"), enumObjectType.TypeInteger)
            myTOP.TOPwbfauto = CheckDBNull(myReader.Item("TOPwbfauto"), enumObjectType.TypeDecimal)
            myTOP.TOPwbfB = CheckDBNull(myReader.Item("TOPwbfB"), enumObjectType.TypeDecimal)
            ' Converted with TypeDecimal, although the property is a Double.
            myTOP.TOPrzrate = CheckDBNull(myReader.Item("TOPrzrate"), enumObjectType.TypeDecimal)
            myTOP.TOPehstatus = CheckDBNull(myReader.Item("TOPehstatus"), enumObjectType.TypeString)
            myTOP.TOPehstatus2 = CheckDBNull(myReader.Item("TOPehstatus2"), enumObjectType.TypeString)
            myTOP.TOPeinheitennrTG = CheckDBNull(myReader.Item("TOPeinheitennrTG"), enumObjectType.TypeString)
            myTOP.TOPeinheitennrKE = CheckDBNull(myReader.Item("TOPeinheitennrKE"), enumObjectType.TypeString)
            myTOP.TOPobjektart = CheckDBNull(myReader.Item("TOPobjektart"), enumObjectType.TypeString)
            myTOP.TOPobjektKurz = CheckDBNull(myReader.Item("TOPobjektKurz"), enumObjectType.TypeString)
            myTOP.TOPobjekt = CheckDBNull(myReader.Item("TOPobjekt"), enumObjectType.TypeString)
            myTOP.TOPregion = CheckDBNull(myReader.Item("TOPregion"), enumObjectType.TypeString)
            myTOP.TOPvkadnr = CheckDBNull(myReader.Item("TOPvkadnr"), enumObjectType.TypeLong)
            myTOP.TOPvkadnr2 = CheckDBNull(myReader.Item("TOPvkadnr2"), enumObjectType.TypeLong)
            myTOP.TOPland = CheckDBNull(myReader.Item("TOPland"), enumObjectType.TypeString)
            myTOP.TOPplz = CheckDBNull(myReader.Item("TOPplz"), enumObjectType.TypeString)
            myTOP.TOPort = CheckDBNull(myReader.Item("TOPort"), enumObjectType.TypeString)
            ' TOPweb and TOPmiete go through TypeInteger, like TOPwbf, and then land in Boolean
            ' fields.
            myTOP.TOPweb = CheckDBNull(myReader.Item("TOPweb"), enumObjectType.TypeInteger)
            myTOP.TOPmiete = CheckDBNull(myReader.Item("TOPmiete"), enumObjectType.TypeInteger)
            myTOP.TOPschluessel = CheckDBNull(myReader.Item("TOPschluessel"), enumObjectType.TypeString)
            myTOP.TOPausstattung = CheckDBNull(myReader.Item("TOPausstattung"), enumObjectType.TypeString)
            myTOP.TOPausführung = CheckDBNull(myReader.Item("TOPausführung"), enumObjectType.TypeString)
            myTOP.TOPmieteN = CheckDBNull(myReader.Item("TOPmieteN"), enumObjectType.TypeDecimal)
            myTOP.TOPmieteB = CheckDBNull(myReader.Item("TOPmieteB"), enumObjectType.TypeDecimal)
            myTOP.TOPbkN = CheckDBNull(myReader.Item("TOPbkN"), enumObjectType.TypeDecimal)
            myTOP.TOPbkB = CheckDBNull(myReader.Item("TOPbkB"), enumObjectType.TypeDecimal)
            myTOP.TOPmieteMwstP = CheckDBNull(myReader.Item("TOPmieteMwstP"), enumObjectType.TypeDecimal)
            myTOP.TOPbkMwstP = CheckDBNull(myReader.Item("TOPbkMwstP"), enumObjectType.TypeDecimal)
            myTOP.TOPausrichtung = CheckDBNull(myReader.Item("TOPausrichtung"), enumObjectType.TypeString)
            myTOP.TOPuegabe = CheckDBNull(myReader.Item("TOPuegabe"), enumObjectType.TypeLong)
            myTOP.TOPkostst = CheckDBNull(myReader.Item("TOPkostst"), enumObjectType.TypeString)
            myTOP.TOPstrasse = CheckDBNull(myReader.Item("TOPstrasse"), enumObjectType.TypeString)
            myTOP.TOPhnr = CheckDBNull(myReader.Item("TOPhnr"), enumObjectType.TypeString)
            myTOP.TOPtgsuv = CheckDBNull(myReader.Item("TOPtgsuv"), enumObjectType.TypeString)
            myTOP.TOPparkett = CheckDBNull(myReader.Item("TOPparkett"), enumObjectType.TypeDecimal)
            myTOP.TOPfliesenb = CheckDBNull(myReader.Item("TOPfliesenb"), enumObjectType.TypeDecimal)
            myTOP.TOPfliesenw = CheckDBNull(myReader.Item("TOPfliesenw"), enumObjectType.TypeDecimal)
            myTOP.TOPtüren = CheckDBNull(myReader.Item("TOPtüren"), enumObjectType.TypeLong)
            myTOP.TOPbäder = CheckDBNull(myReader.Item("TOPbäder"), enumObjectType.TypeLong)
            myTOP.TOPwannen = CheckDBNull(myReader.Item("TOPwannen"), enumObjectType.TypeLong)
            myTOP.TOPwc = CheckDBNull(myReader.Item("TOPwc"), enumObjectType.TypeLong)
            myTOP.TOPwcraum = CheckDBNull(myReader.Item("TOPwcraum"), enumObjectType.TypeLong)
            myTOP.TOPduschen = CheckDBNull(myReader.Item("TOPduschen"), enumObjectType.TypeLong)
            myTOP.TOPhwbwert = CheckDBNull(myReader.Item("TOPhwbwert"), enumObjectType.TypeDecimal)
            myTOP.TOPhwbklasse = CheckDBNull(myReader.Item("TOPhwbklasse"), enumObjectType.TypeString)
            myTOP.TOPbaueinheit = CheckDBNull(myReader.Item("TOPbaueinheit"), enumObjectType.TypeString)
            myTOP.TOPloek = CheckDBNull(myReader.Item("TOPloek"), enumObjectType.TypeString)
            ' This stored change date is what Update_TOPS later passes to CheckAEDA alongside the
            ' caller's copy.
            myTOP.TOPaeda = CheckDBNull(myReader.Item("TOPaeda"), enumObjectType.Typedate)
            myTOP.TOPaeuser = CheckDBNull(myReader.Item("TOPaeuser"), enumObjectType.TypeString)
            myTOP.TOPerda = CheckDBNull(myReader.Item("TOPerda"), enumObjectType.Typedate)
            myTOP.TOPeruser = CheckDBNull(myReader.Item("TOPeruser"), enumObjectType.TypeString)

            ' These columns exist only in the joined query, so reading them without nJoin would
            ' fail.
            If nJoin <> "" Then
                ' With no linked contract these are DBNull, and the fields receive whatever
                ' CheckDBNull returns for each type.
                myTOP._KVKvertragsnr = CheckDBNull(myReader.Item("KVKvertragsnr"), enumObjectType.TypeLong)
                myTOP._KVKsteuertyp = CheckDBNull(myReader.Item("KVKsteuertyp"), enumObjectType.TypeString)
                myTOP._KVKunterschrift = CheckDBNull(myReader.Item("KVKunterschrift"), enumObjectType.Typedate)
                myTOP._KVKadnr = CheckDBNull(myReader.Item("KVKadnr"), enumObjectType.TypeLong)
                myTOP._KVKadnr2 = CheckDBNull(myReader.Item("KVKadnr2"), enumObjectType.TypeLong)
                ' Read through the aliases defined in the joined SELECT, not through the ADRESSE
                ' column name.
                myTOP._ADsube1 = CheckDBNull(myReader.Item("AD1sube"), enumObjectType.TypeString)
                myTOP._ADsube2 = CheckDBNull(myReader.Item("AD2sube"), enumObjectType.TypeString)
                myTOP._KVKdatum = CheckDBNull(myReader.Item("KVKdatum"), enumObjectType.Typedate)
                myTOP._KVKuebergabe = CheckDBNull(myReader.Item("KVKuebergabe"), enumObjectType.Typedate)
                myTOP._KVKwbf = CheckDBNull(myReader.Item("KVKwbf"), enumObjectType.TypeString)
            End If

        Else
            ' The empty result means the key was not found, while the error path also returns
            ' Nothing.
            myTOP = Nothing
        End If

        ' The reader is closed before returning, so the next command on gCnn does not find it
        ' open.
        myReader.Close()

        Return myTOP
ErrorHandler:
        ' myReader is still Nothing when the error came before ExecuteReader, hence the check
        ' before closing.
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_TOPS")

        ' The caller gets Nothing, just as for a key that does not exist.
        Return Nothing

    End Function

#End Region

#Region "Check_TOPS"

    ''' <summary>
    ''' Überprüft den Schlüssel einer TOPS-Datei, wenn vorhanden wird True zurück gegeben
    ''' </summary>
    ''' <param name="nTOPprojektnr">Die gesuchtes TOPS-projektnummer</param>
    ''' <param name="nTOPeinheitennr">Die gesuchtes TOPS-einheitennummer</param>
    Public Shared Function Check_TOPS(ByVal nTOPprojektnr As Long, ByVal nTOPeinheitennr As String) As Boolean

        ' Shared, so callers can test a key without an instance. It returns True only when a row
        ' with exactly this key exists.
        Dim myCommand As OleDbCommand
        Dim myReader As OleDbDataReader
        Dim mySQL As String
        Dim myTOP As New TOPS

        On Error GoTo ErrorHandler

        ' Selects only the unit-number column, because only the existence of a row matters.
        mySQL = "SELECT TOPeinheitennr FROM TOPS WHERE TOPprojektnr = " & nTOPprojektnr & " AND TOPeinheitennr = ?"

        myCommand = New OleDbCommand(mySQL, gCnn)
        myCommand.Parameters.AddWithValue("?", If(nTOPeinheitennr, ""))
        ' The reader is opened on gCnn and closed on every path below.
        myReader = myCommand.ExecuteReader()

        myReader.Read()

        ' HasRows decides the answer; the value read is not used.
        If myReader.HasRows Then
            myReader.Close()
            Return True
        Else
            myReader.Close()
            Return False
        End If

ErrorHandler:
        ' Closes the reader only if it was opened and is still open.
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Check_TOPS")

        ' An error also returns False, so a failed query looks like a missing key apart from the
        ' message box.
        Return False

    End Function

#End Region

#Region " Tools "

    ''' <summary>
    ''' Hängt einen Textwert als Parameter an das Kommando an
    ''' </summary>
    ''' <param name="myCommand">Das Kommando</param>
    ''' <param name="sValue">Der Textwert</param>
    Private Shared Sub AddTextParameter(ByVal myCommand As OleDbCommand, ByVal sValue As String)
        ' The name "?" is ignored by OleDb, which binds by position. Nothing becomes an empty
        ' string, so every text placeholder receives a string.
        myCommand.Parameters.AddWithValue("?", If(sValue, ""))
    End Sub

    ''' <summary>
    ''' Kürzel Ersetzen: " --> '
    ''' </summary>
    ''' <param name="mTOPS">TOP-Objekt für kürzelüberprüfung</param>
    Private Function Replace_Az(ByVal mTOPS As TOPS) As TOPS

        'Kürzel ersetzen: " --> '
        mTOPS.TOPeinheitennr = Replace(mTOPS.TOPeinheitennr, ChrW(34), "'")
        ' Each double quote in these string properties is replaced by a single quote; for example,
        ' Top "A" becomes Top 'A'. TOPehstatus2, TOPausführung, TOPkostst, TOPstrasse, TOPhnr,
        ' TOPtgsuv, TOPhwbklasse and TOPbaueinheit are not processed.
        mTOPS.TOPbaulos = Replace(mTOPS.TOPbaulos, ChrW(34), "'")
        mTOPS.TOPparifizierung = Replace(mTOPS.TOPparifizierung, ChrW(34), "'")
        mTOPS.TOPbezeichnung = Replace(mTOPS.TOPbezeichnung, ChrW(34), "'")
        mTOPS.TOPeinheitenart = Replace(mTOPS.TOPeinheitenart, ChrW(34), "'")
        mTOPS.TOPgeschoss = Replace(mTOPS.TOPgeschoss, ChrW(34), "'")
        mTOPS.TOPsonstflaeche = Replace(mTOPS.TOPsonstflaeche, ChrW(34), "'")
        mTOPS.TOPvkbembrutto = Replace(mTOPS.TOPvkbembrutto, ChrW(34), "'")
        mTOPS.TOPvkbemnetto = Replace(mTOPS.TOPvkbemnetto, ChrW(34), "'")
        mTOPS.TOPehstatus = Replace(mTOPS.TOPehstatus, ChrW(34), "'")
        mTOPS.TOPobjektart = Replace(mTOPS.TOPobjektart, ChrW(34), "'")
        mTOPS.TOPobjektKurz = Replace(mTOPS.TOPobjektKurz, ChrW(34), "'")
        mTOPS.TOPobjekt = Replace(mTOPS.TOPobjekt, ChrW(34), "'")
        mTOPS.TOPregion = Replace(mTOPS.TOPregion, ChrW(34), "'")
        mTOPS.TOPland = Replace(mTOPS.TOPland, ChrW(34), "'")
        mTOPS.TOPplz = Replace(mTOPS.TOPplz, ChrW(34), "'")
        mTOPS.TOPort = Replace(mTOPS.TOPort, ChrW(34), "'")
        mTOPS.TOPschluessel = Replace(mTOPS.TOPschluessel, ChrW(34), "'")
        mTOPS.TOPausstattung = Replace(mTOPS.TOPausstattung, ChrW(34), "'")
        ' Runs after the lock normalization in Insert_TOPS and Update_TOPS, so it meets only "*",
        ' "A" or " ".
        mTOPS.TOPloek = Replace(mTOPS.TOPloek, ChrW(34), "'")
        mTOPS.TOPaeuser = Replace(mTOPS.TOPaeuser, ChrW(34), "'")
        mTOPS.TOPeruser = Replace(mTOPS.TOPeruser, ChrW(34), "'")
        mTOPS.TOPausrichtung = Replace(mTOPS.TOPausrichtung, ChrW(34), "'")
        mTOPS.TOPeinheitennrTG = Replace(mTOPS.TOPeinheitennrTG, ChrW(34), "'")
        mTOPS.TOPeinheitennrKE = Replace(mTOPS.TOPeinheitennrKE, ChrW(34), "'")

        ' TOPS is a reference type, so the changes above are already visible on the caller's
        ' object. Insert_TOPS and Update_TOPS ignore this return value for that reason.
        Return mTOPS

    End Function

#End Region

#Region " Properties "

    ''' <summary>
    ''' Concatenated as digits into every WHERE clause of this class.
    ''' </summary>
    Public Property TOPprojektnr() As Long
        Get
            Return Me.mTOPprojektnr
        End Get
        Set(ByVal Value As Long)
            Me.mTOPprojektnr = Value
        End Set
    End Property

    ''' <summary>
    ''' Bound as the last parameter of every keyed statement. Changing it on an object and calling
    ''' Update_TOPS matches no row under the new number; use Update_TOPS_Einheit with the old number
    ''' instead.
    ''' </summary>
    Public Property TOPeinheitennr() As String
        Get
            Return Me.mTOPeinheitennr
        End Get
        Set(ByVal Value As String)
            Me.mTOPeinheitennr = Value
        End Set
    End Property

    Public Property TOPbaulos() As String
        Get
            Return Me.mTOPbaulos
        End Get
        Set(ByVal Value As String)
            Me.mTOPbaulos = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty stored values come back from Read_TOPS as the unit number.
    ''' </summary>
    Public Property TOPparifizierung() As String
        Get
            Return Me.mTOPparifizierung
        End Get
        Set(ByVal Value As String)
            Me.mTOPparifizierung = Value
        End Set
    End Property

    Public Property TOPbezeichnung() As String
        Get
            Return Me.mTOPbezeichnung
        End Get
        Set(ByVal Value As String)
            Me.mTOPbezeichnung = Value
        End Set
    End Property

    Public Property TOPeinheitenart() As String
        Get
            Return Me.mTOPeinheitenart
        End Get
        Set(ByVal Value As String)
            Me.mTOPeinheitenart = Value
        End Set
    End Property

    Public Property TOPgeschoss() As String
        Get
            Return Me.mTOPgeschoss
        End Get
        Set(ByVal Value As String)
            Me.mTOPgeschoss = Value
        End Set
    End Property

    Public Property TOPzimmer() As Decimal
        Get
            Return Me.mTOPzimmer
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPzimmer = Value
        End Set
    End Property

    Public Property TOPnutzwert() As Long
        Get
            Return Me.mTOPnutzwert
        End Get
        Set(ByVal Value As Long)
            Me.mTOPnutzwert = Value
        End Set
    End Property

    Public Property TOPgrundbuchsanteil() As Decimal
        Get
            Return Me.mTOPgrundbuchsanteil
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPgrundbuchsanteil = Value
        End Set
    End Property

    Public Property TOPwohnflaeche() As Decimal
        Get
            Return Me.mTOPwohnflaeche
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPwohnflaeche = Value
        End Set
    End Property

    Public Property TOPnutzflaeche() As Decimal
        Get
            Return Me.mTOPnutzflaeche
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPnutzflaeche = Value
        End Set
    End Property

    Public Property TOPterasse() As Decimal
        Get
            Return Me.mTOPterasse
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPterasse = Value
        End Set
    End Property

    Public Property TOPterrbox() As Decimal
        Get
            Return Me.mTOPterrbox
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPterrbox = Value
        End Set
    End Property

    Public Property TOPbalkon() As Decimal
        Get
            Return Me.mTOPbalkon
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPbalkon = Value
        End Set
    End Property

    Public Property TOPloggia() As Decimal
        Get
            Return Me.mTOPloggia
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPloggia = Value
        End Set
    End Property

    Public Property TOPgarten() As Decimal
        Get
            Return Me.mTOPgarten
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPgarten = Value
        End Set
    End Property

    Public Property TOPkellerabteil() As Decimal
        Get
            Return Me.mTOPkellerabteil
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPkellerabteil = Value
        End Set
    End Property

    Public Property TOPsonstflaeche() As String
        Get
            Return Me.mTOPsonstflaeche
        End Get
        Set(ByVal Value As String)
            Me.mTOPsonstflaeche = Value
        End Set
    End Property

    Public Property TOPsonstige() As Decimal
        Get
            Return Me.mTOPsonstige
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPsonstige = Value
        End Set
    End Property

    ''' <summary>
    ''' List gross price; the full insert and update write it, while Update_TOPS_VKist leaves it
    ''' alone.
    ''' </summary>
    Public Property TOPvkpreisbrutto() As Decimal
        Get
            Return Me.mTOPvkpreisbrutto
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPvkpreisbrutto = Value
        End Set
    End Property

    ''' <summary>
    ''' The source for TOPvkSOLbrutto whenever gCustOpt11 is neither "1" nor "2".
    ''' </summary>
    Public Property TOPvkISTbrutto() As Decimal
        Get
            Return Me.mTOPvkISTbrutto
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPvkISTbrutto = Value
        End Set
    End Property

    Public Property TOPvkbembrutto() As String
        Get
            Return Me.mTOPvkbembrutto
        End Get
        Set(ByVal Value As String)
            Me.mTOPvkbembrutto = Value
        End Set
    End Property

    Public Property TOPvkpreisnetto() As Decimal
        Get
            Return Me.mTOPvkpreisnetto
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPvkpreisnetto = Value
        End Set
    End Property

    ''' <summary>
    ''' The source for TOPvkSOLnetto under the same gCustOpt11 rule.
    ''' </summary>
    Public Property TOPvkISTnetto() As Decimal
        Get
            Return Me.mTOPvkISTnetto
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPvkISTnetto = Value
        End Set
    End Property

    Public Property TOPvkbemnetto() As String
        Get
            Return Me.mTOPvkbemnetto
        End Get
        Set(ByVal Value As String)
            Me.mTOPvkbemnetto = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer view of a Boolean field. Setting 5 and reading back gives -1, and -1 or 0 is what
    ''' the SQL text receives.
    ''' </summary>
    Public Property TOPwbf() As Integer
        Get
            Return Me.mTOPwbf
        End Get
        Set(ByVal Value As Integer)
            Me.mTOPwbf = Value
        End Set
    End Property

    Public Property TOPwbfB() As Decimal
        Get
            Return Me.mTOPwbfB
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPwbfB = Value
        End Set
    End Property

    Public Property TOPwbfauto() As Decimal
        Get
            Return Me.mTOPwbfauto
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPwbfauto = Value
        End Set
    End Property

    ''' <summary>
    ''' A status of "4" is one of the conditions under which Update_TOPS clears TOPweb.
    ''' </summary>
    Public Property TOPehstatus() As String
        Get
            Return Me.mTOPehstatus
        End Get
        Set(ByVal Value As String)
            Me.mTOPehstatus = Value
        End Set
    End Property

    Public Property TOPehstatus2() As String
        Get
            Return Me.mTOPehstatus2
        End Get
        Set(ByVal Value As String)
            Me.mTOPehstatus2 = Value
        End Set
    End Property

    Public Property TOPeinheitennrTG() As String
        Get
            Return Me.mTOPeinheitennrTG
        End Get
        Set(ByVal Value As String)
            Me.mTOPeinheitennrTG = Value
        End Set
    End Property

    Public Property TOPeinheitennrKE() As String
        Get
            Return Me.mTOPeinheitennrKE
        End Get
        Set(ByVal Value As String)
            Me.mTOPeinheitennrKE = Value
        End Set
    End Property

    Public Property TOPobjektart() As String
        Get
            Return Me.mTOPobjektart
        End Get
        Set(ByVal Value As String)
            Me.mTOPobjektart = Value
        End Set
    End Property

    Public Property TOPobjektKurz() As String
        Get
            Return Me.mTOPobjektKurz
        End Get
        Set(ByVal Value As String)
            Me.mTOPobjektKurz = Value
        End Set
    End Property

    Public Property TOPobjekt() As String
        Get
            Return Me.mTOPobjekt
        End Get
        Set(ByVal Value As String)
            Me.mTOPobjekt = Value
        End Set
    End Property

    Public Property TOPregion() As String
        Get
            Return Me.mTOPregion
        End Get
        Set(ByVal Value As String)
            Me.mTOPregion = Value
        End Set
    End Property

    ''' <summary>
    ''' Written by Update_TOPS, Update_TOPS_Status and Update_TOPS_Mietwerte alike.
    ''' </summary>
    Public Property TOPvkadnr() As Long
        Get
            Return Me.mTOPvkadnr
        End Get
        Set(ByVal Value As Long)
            Me.mTOPvkadnr = Value
        End Set
    End Property

    Public Property TOPvkadnr2() As Long
        Get
            Return Me.mTOPvkadnr2
        End Get
        Set(ByVal Value As Long)
            Me.mTOPvkadnr2 = Value
        End Set
    End Property

    Public Property TOPland() As String
        Get
            Return Me.mTOPland
        End Get
        Set(ByVal Value As String)
            Me.mTOPland = Value
        End Set
    End Property

    Public Property TOPplz() As String
        Get
            Return Me.mTOPplz
        End Get
        Set(ByVal Value As String)
            Me.mTOPplz = Value
        End Set
    End Property

    Public Property TOPort() As String
        Get
            Return Me.mTOPort
        End Get
        Set(ByVal Value As String)
            Me.mTOPort = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer view of a Boolean field. Update_TOPS compares it with True and False, which works
    ''' because True converts to -1.
    ''' </summary>
    Public Property TOPweb() As Integer
        Get
            Return Me.mTOPweb
        End Get
        Set(ByVal Value As Integer)
            Me.mTOPweb = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer view of a Boolean field. Only a value of 0 lets the status "4" rule in Update_TOPS
    ''' clear TOPweb.
    ''' </summary>
    Public Property TOPmiete() As Integer
        Get
            Return Me.mTOPmiete
        End Get
        Set(ByVal Value As Integer)
            Me.mTOPmiete = Value
        End Set
    End Property

    Public Property TOPschluessel() As String
        Get
            Return Me.mTOPschluessel
        End Get
        Set(ByVal Value As String)
            Me.mTOPschluessel = Value
        End Set
    End Property

    Public Property TOPausstattung() As String
        Get
            Return Me.mTOPausstattung
        End Get
        Set(ByVal Value As String)
            Me.mTOPausstattung = Value
        End Set
    End Property

    Public Property TOPmieteN() As Decimal
        Get
            Return Me.mTOPmieteN
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPmieteN = Value
        End Set
    End Property

    Public Property TOPmieteMwstP() As Decimal
        Get
            Return Me.mTOPmieteMwstP
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPmieteMwstP = Value
        End Set
    End Property

    Public Property TOPmieteB() As Decimal
        Get
            Return Me.mTOPmieteB
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPmieteB = Value
        End Set
    End Property

    Public Property TOPbkN() As Decimal
        Get
            Return Me.mTOPbkN
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPbkN = Value
        End Set
    End Property

    Public Property TOPbkMwstP() As Decimal
        Get
            Return Me.mTOPbkMwstP
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPbkMwstP = Value
        End Set
    End Property

    Public Property TOPbkB() As Decimal
        Get
            Return Me.mTOPbkB
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPbkB = Value
        End Set
    End Property

    Public Property TOPausrichtung() As String
        Get
            Return Me.mTOPausrichtung
        End Get
        Set(ByVal Value As String)
            Me.mTOPausrichtung = Value
        End Set
    End Property

    ''' <summary>
    ''' Saved only as "*", "A" or " "; any other assigned value is turned into " " by Insert_TOPS
    ''' and Update_TOPS.
    ''' </summary>
    Public Property TOPloek() As String
        Get
            Return Me.mTOPloek
        End Get
        Set(ByVal Value As String)
            Me.mTOPloek = Value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the value from the last Read_TOPS. After Update_TOPS the stored row has Now, so
    ''' re-read before another full update from the same object.
    ''' </summary>
    Public Property TOPaeda() As Date
        Get
            Return Me.mTOPaeda
        End Get
        Set(ByVal Value As Date)
            Me.mTOPaeda = Value
        End Set
    End Property

    Public Property TOPaeuser() As String
        Get
            Return Me.mTOPaeuser
        End Get
        Set(ByVal Value As String)
            Me.mTOPaeuser = Value
        End Set
    End Property

    ''' <summary>
    ''' Update_TOPS saves this value as is; Insert_TOPS ignores it and stores Now.
    ''' </summary>
    Public Property TOPerda() As Date
        Get
            Return Me.mTOPerda
        End Get
        Set(ByVal Value As Date)
            Me.mTOPerda = Value
        End Set
    End Property

    ''' <summary>
    ''' Update_TOPS saves this value through a parameter; Insert_TOPS stores gWinUser instead.
    ''' </summary>
    Public Property TOPeruser() As String
        Get
            Return Me.mTOPeruser
        End Get
        Set(ByVal Value As String)
            Me.mTOPeruser = Value
        End Set
    End Property

    Public Property TOPkostst() As String
        Get
            Return Me.mTOPkostst
        End Get
        Set(ByVal Value As String)
            Me.mTOPkostst = Value
        End Set
    End Property

    Public Property TOPstrasse() As String
        Get
            Return Me.mTOPstrasse
        End Get
        Set(ByVal Value As String)
            Me.mTOPstrasse = Value
        End Set
    End Property

    Public Property TOPhnr() As String
        Get
            Return Me.mTOPhnr
        End Get
        Set(ByVal Value As String)
            Me.mTOPhnr = Value
        End Set
    End Property

    Public Property TOPtgsuv() As String
        Get
            Return Me.mTOPtgsuv
        End Get
        Set(ByVal Value As String)
            Me.mTOPtgsuv = Value
        End Set
    End Property

    ''' <summary>
    ''' The _PJ properties are not loaded or saved by this class; callers fill and read them
    ''' directly.
    ''' </summary>
    Public Property _PJname() As String
        Get
            Return Me.m_PJname
        End Get
        Set(ByVal Value As String)
            Me.m_PJname = Value
        End Set
    End Property
    Public Property TOPvkMODbrutto() As Decimal
        Get
            Return Me.mTOPvkMODbrutto
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPvkMODbrutto = Value
        End Set
    End Property

    Public Property TOPvkMODnetto() As Decimal
        Get
            Return Me.mTOPvkMODnetto
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPvkMODnetto = Value
        End Set
    End Property

    Public Property TOPvkZUBbrutto() As Decimal
        Get
            Return Me.mTOPvkZUBbrutto
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPvkZUBbrutto = Value
        End Set
    End Property

    Public Property TOPvkZUBnetto() As Decimal
        Get
            Return Me.mTOPvkZUBnetto
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPvkZUBnetto = Value
        End Set
    End Property

    ''' <summary>
    ''' Overwritten from TOPvkISTbrutto before saving unless gCustOpt11 is "1" or "2".
    ''' </summary>
    Public Property TOPvkSOLbrutto() As Decimal
        Get
            Return Me.mTOPvkSOLbrutto
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPvkSOLbrutto = Value
        End Set
    End Property

    ''' <summary>
    ''' Overwritten from TOPvkISTnetto under the same rule.
    ''' </summary>
    Public Property TOPvkSOLnetto() As Decimal
        Get
            Return Me.mTOPvkSOLnetto
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPvkSOLnetto = Value
        End Set
    End Property

    Public Property _PJkurzzeichen() As String
        Get
            Return Me.m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            Me.m_PJkurzzeichen = Value
        End Set
    End Property

    Public Property _PJbereich() As String
        Get
            Return Me.m_PJbereich
        End Get
        Set(ByVal Value As String)
            Me.m_PJbereich = Value
        End Set
    End Property
    Public Property _PJmandant() As String
        Get
            Return Me.m_PJmandant
        End Get
        Set(ByVal Value As String)
            Me.m_PJmandant = Value
        End Set
    End Property

    Public Property _PJland() As String
        Get
            Return Me.m_PJland
        End Get
        Set(ByVal Value As String)
            Me.m_PJland = Value
        End Set
    End Property

    Public Property _PJwbf() As Decimal
        Get
            Return Me.m_PJwbf
        End Get
        Set(ByVal Value As Decimal)
            Me.m_PJwbf = Value
        End Set
    End Property

    Public Property _PJwbfmax() As Decimal
        Get
            Return Me.m_PJwbfmax
        End Get
        Set(ByVal Value As Decimal)
            Me.m_PJwbfmax = Value
        End Set
    End Property

    Public Property _PJwbffix() As Decimal
        Get
            Return Me.m_PJwbffix
        End Get
        Set(ByVal Value As Decimal)
            Me.m_PJwbffix = Value
        End Set
    End Property

    Public Property _PJustproz() As Decimal
        Get
            Return Me.m_PJustproz
        End Get
        Set(ByVal Value As Decimal)
            Me.m_PJustproz = Value
        End Set
    End Property

    Public Property _PJprojektstatus() As String
        Get
            Return Me.m_PJprojektstatus
        End Get
        Set(ByVal Value As String)
            Me.m_PJprojektstatus = Value
        End Set
    End Property

    Public Property _PJuegabe() As Date
        Get
            Return Me.m_PJuegabe
        End Get
        Set(ByVal Value As Date)
            Me.m_PJuegabe = Value
        End Set
    End Property

    Public Property _PJweb() As Boolean
        Get
            Return Me.m_PJweb
        End Get
        Set(ByVal Value As Boolean)
            Me.m_PJweb = Value
        End Set
    End Property

    Public Property _PJprojektart() As String
        Get
            Return Me.m_PJprojektart
        End Get
        Set(ByVal Value As String)
            Me.m_PJprojektart = Value
        End Set
    End Property

    ''' <summary>
    ''' Loaded only by the joined Read_TOPS.
    ''' </summary>
    Public Property _KVKsteuertyp() As String
        Get
            Return Me.m_KVKsteuertyp
        End Get
        Set(ByVal Value As String)
            Me.m_KVKsteuertyp = Value
        End Set
    End Property
    ''' <summary>
    ''' Stays 0 after a Read_TOPS without nJoin.
    ''' </summary>
    Public Property _KVKvertragsnr() As Long
        Get
            Return Me.m_KVKvertragsnr
        End Get
        Set(ByVal Value As Long)
            Me.m_KVKvertragsnr = Value
        End Set
    End Property

    Public Property _KVKunterschrift() As Date
        Get
            Return Me.m_KVKunterschrift
        End Get
        Set(ByVal Value As Date)
            Me.m_KVKunterschrift = Value
        End Set
    End Property

    Public Property _KVKdatum() As Date
        Get
            Return Me.m_KVKdatum
        End Get
        Set(ByVal Value As Date)
            Me.m_KVKdatum = Value
        End Set
    End Property

    Public Property _KVKuebergabe() As Date
        Get
            Return Me.m_KVKuebergabe
        End Get
        Set(ByVal Value As Date)
            Me.m_KVKuebergabe = Value
        End Set
    End Property

    Public Property _KVKwbf() As String
        Get
            Return Me.m_KVKwbf
        End Get
        Set(ByVal Value As String)
            Me.m_KVKwbf = Value
        End Set
    End Property

    ''' <summary>
    ''' Not loaded by the joined Read_TOPS, unlike the other _KVK properties.
    ''' </summary>
    Public Property _KVKfreikonv() As String
        Get
            Return Me.m_KVKfreikonv
        End Get
        Set(ByVal Value As String)
            Me.m_KVKfreikonv = Value
        End Set
    End Property

    Public Property _ADsube() As String
        Get
            Return Me.m_ADsube
        End Get
        Set(ByVal Value As String)
            Me.m_ADsube = Value
        End Set
    End Property

    Public Property _ADsprache() As String
        Get
            Return Me.m_ADsprache
        End Get
        Set(ByVal Value As String)
            Me.m_ADsprache = Value
        End Set
    End Property
    ''' <summary>
    ''' Loaded from AD1sube by the joined Read_TOPS.
    ''' </summary>
    Public Property _ADsube1() As String
        Get
            Return Me.m_ADsube1
        End Get
        Set(ByVal Value As String)
            Me.m_ADsube1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Loaded from AD2sube by the joined Read_TOPS.
    ''' </summary>
    Public Property _ADsube2() As String
        Get
            Return Me.m_ADsube2
        End Get
        Set(ByVal Value As String)
            Me.m_ADsube2 = Value
        End Set
    End Property

    Public Property _ADsube3() As String
        Get
            Return Me.m_ADsube3
        End Get
        Set(ByVal Value As String)
            Me.m_ADsube3 = Value
        End Set
    End Property

    Public Property _ADsube4() As String
        Get
            Return Me.m_ADsube4
        End Get
        Set(ByVal Value As String)
            Me.m_ADsube4 = Value
        End Set
    End Property
    Public Property _ADsube5() As String
        Get
            Return Me.m_ADsube5
        End Get
        Set(ByVal Value As String)
            Me.m_ADsube5 = Value
        End Set
    End Property

    Public Property _TOPeinheitenart3() As String
        Get
            Return Me.m_TOPeinheitenart3
        End Get
        Set(ByVal Value As String)
            Me.m_TOPeinheitenart3 = Value
        End Set
    End Property
    Public Property _TOPeinheitenart4() As String
        Get
            Return Me.m_TOPeinheitenart4
        End Get
        Set(ByVal Value As String)
            Me.m_TOPeinheitenart4 = Value
        End Set
    End Property

    ''' <summary>
    ''' A Long, concatenated as digits; not the Date held by _PJuegabe.
    ''' </summary>
    Public Property TOPuegabe() As Long
        Get
            Return Me.mTOPuegabe
        End Get
        Set(ByVal Value As Long)
            Me.mTOPuegabe = Value
        End Set
    End Property
    Public Property _WWsort() As Long
        Get
            Return Me.m_WWsort
        End Get
        Set(ByVal Value As Long)
            Me.m_WWsort = Value
        End Set
    End Property

    Public Property _WWtext1() As String
        Get
            Return Me.m_WWtext1
        End Get
        Set(ByVal Value As String)
            Me.m_WWtext1 = Value
        End Set
    End Property
    Public Property _WWtext3() As String
        Get
            Return Me.m_WWtext3
        End Get
        Set(ByVal Value As String)
            Me.m_WWtext3 = Value
        End Set
    End Property

    ''' <summary>
    ''' Not used by the WWW reset in Update_TOPS, which builds its own WWW object.
    ''' </summary>
    Public Property _WWportale() As String
        Get
            Return Me.m_WWportale
        End Get
        Set(ByVal Value As String)
            Me.m_WWportale = Value
        End Set
    End Property

    Public Property _WWvktopz() As Decimal
        Get
            Return Me.m_WWvktopz
        End Get
        Set(ByVal Value As Decimal)
            Me.m_WWvktopz = Value
        End Set
    End Property
    Public Property _WWvktop() As String
        Get
            Return Me.m_WWvktop
        End Get
        Set(ByVal Value As String)
            Me.m_WWvktop = Value
        End Set
    End Property
    Public Property _BLanschrift() As String
        Get
            Return Me.m_BLanschrift
        End Get
        Set(ByVal Value As String)
            Me.m_BLanschrift = Value
        End Set
    End Property

    Public Property _WWhaus() As String
        Get
            Return Me.m_WWhaus
        End Get
        Set(ByVal Value As String)
            Me.m_WWhaus = Value
        End Set
    End Property
    ''' <summary>
    ''' Bound as the 23rd parameter in the full insert and update; Replace_Az leaves it unchanged.
    ''' </summary>
    Public Property TOPausführung() As String
        Get
            Return Me.mTOPausführung
        End Get
        Set(ByVal Value As String)
            Me.mTOPausführung = Value
        End Set
    End Property

    Public Property TOPparkett() As Decimal
        Get
            Return Me.mTOPparkett
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPparkett = Value
        End Set
    End Property

    Public Property TOPfliesenb() As Decimal
        Get
            Return Me.mTOPfliesenb
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPfliesenb = Value
        End Set
    End Property

    Public Property TOPfliesenw() As Decimal
        Get
            Return Me.mTOPfliesenw
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPfliesenw = Value
        End Set
    End Property

    Public Property TOPtüren() As Long
        Get
            Return Me.mTOPtüren
        End Get
        Set(ByVal Value As Long)
            Me.mTOPtüren = Value
        End Set
    End Property

    Public Property TOPbäder() As Long
        Get
            Return Me.mTOPbäder
        End Get
        Set(ByVal Value As Long)
            Me.mTOPbäder = Value
        End Set
    End Property

    Public Property TOPwannen() As Long
        Get
            Return Me.mTOPwannen
        End Get
        Set(ByVal Value As Long)
            Me.mTOPwannen = Value
        End Set
    End Property

    Public Property TOPwc() As Long
        Get
            Return Me.mTOPwc
        End Get
        Set(ByVal Value As Long)
            Me.mTOPwc = Value
        End Set
    End Property

    Public Property TOPwcraum() As Long
        Get
            Return Me.mTOPwcraum
        End Get
        Set(ByVal Value As Long)
            Me.mTOPwcraum = Value
        End Set
    End Property

    Public Property TOPduschen() As Long
        Get
            Return Me.mTOPduschen
        End Get
        Set(ByVal Value As Long)
            Me.mTOPduschen = Value
        End Set
    End Property

    Public Property TOPhwbwert() As Decimal
        Get
            Return Me.mTOPhwbwert
        End Get
        Set(ByVal Value As Decimal)
            Me.mTOPhwbwert = Value
        End Set
    End Property

    Public Property TOPhwbklasse() As String
        Get
            Return Me.mTOPhwbklasse
        End Get
        Set(ByVal Value As String)
            Me.mTOPhwbklasse = Value
        End Set
    End Property
    ''' <summary>
    ''' Loaded from KVERTRAG.KVKadnr by the joined Read_TOPS; it is also the join key for the first
    ''' address alias.
    ''' </summary>
    Public Property _KVKadnr() As Long
        Get
            Return Me.m_KVKadnr
        End Get
        Set(ByVal Value As Long)
            Me.m_KVKadnr = Value
        End Set
    End Property

    ''' <summary>
    ''' Loaded from KVERTRAG.KVKadnr2; it is also the join key for the second address alias.
    ''' </summary>
    Public Property _KVKadnr2() As Long
        Get
            Return Me.m_KVKadnr2
        End Get
        Set(ByVal Value As Long)
            Me.m_KVKadnr2 = Value
        End Set
    End Property
    Public Property _ADemail1() As String
        Get
            Return Me.m_ADemail1
        End Get
        Set(ByVal Value As String)
            Me.m_ADemail1 = Value
        End Set
    End Property


    ''' <summary>
    ''' A Double, passed through StrFld and gAZ on save like the Decimal values.
    ''' </summary>
    Public Property TOPrzrate() As Double
        Get
            Return Me.mTOPrzrate
        End Get
        Set(ByVal Value As Double)
            Me.mTOPrzrate = Value
        End Set
    End Property

    ''' <summary>
    ''' Bound as the 30th parameter, between TOPhwbklasse and TOPloek, in both Insert_TOPS and
    ''' Update_TOPS.
    ''' </summary>
    Public Property TOPbaueinheit() As String
        Get
            Return Me.mTOPbaueinheit
        End Get
        Set(ByVal Value As String)
            Me.mTOPbaueinheit = Value
        End Set
    End Property
#End Region

End Class
