Imports GCON.syKonstanten
Imports GCON.syFunktionen

Imports System.Data.OleDb

Partial Public Class ADRESSE
    Private mADadnr As Long
    Private mADadtype As String
    Private mADanrede As String
    Private mADbriefa As String
    Private mADtitel As String
    Private mADtitelB As String
    Private mADznf1 As String
    Private mADvnf2 As String
    Private mADsube As String
    Private mADstrasse As String
    Private mADstrobjekt As String
    Private mADland As String
    Private mADplz As String
    Private mADort As String
    Private mADzuskennz As String
    Private mADnomail As Boolean
    Private mADledname As String
    Private mADberuf As String
    Private mADtelp As String
    Private mADfaxp As String
    Private mADtelf As String
    Private mADfaxf As String
    Private mADsipnr As String
    Private mADmobil1 As String
    Private mADmobil2 As String
    Private mADgebdatum As Date
    Private mADfamstand As String
    Private mADstaatsb As String
    Private mADemail As String
    Private mADinternet As String
    Private mADfadnr As Long
    Private mADbemerkung As String
    Private mADfoto As Long
    Private mADbankblz As String
    Private mADbank As String
    Private mADbankbic As String
    Private mADbankkonto As String
    Private mADbankiban As String
    Private mADfinummer As String
    Private mADuid As String
    Private mADquelle As String
    Private mADfunktion As String
    Private mADxid As String
    Private mADxname As String
    Private mADolkentryid As String
    Private mADzustaendig As String
    Private mADdoklink As String
    Private mADkonto As String
    Private mADkontoDeb As String
    Private mADdgnr As String
    Private mADrevCharge As String

    Private mADgebort As String
    Private mADsvnr As String
    Private mADsprache As String
    Private mADdsgvo As String
    Private mADloek As String

    Private mADaeda As Date
    Private mADaeuser As String
    Private mADerda As Date
    Private mADeruser As String

    Private m_ADadtype As String
    Private m_ADsube As String
    Private m_ADtelf As String
    Private m_ADfaxf As String
    Private m_ADmobil2 As String
    Private m_ADemail As String
    Private m_ADstrasse As String
    Private m_ADland As String
    Private m_ADplz As String
    Private m_ADort As String
    Private m_Kaeufer As Integer
    Private m_Kvertrag As Long
    Private m_Kopieeintrag As Boolean
    Private m_Projektnr As Long
    Private m_Einheitennr As String
    Private m_Erstkontakt As Date
    Private m_KopieErzeugen As Boolean
    Private m_KVKadnr3 As Long
    Private m_Mail2 As String
    Private m_Mail3 As String
    Private m_Docs As Long
    Private m_GFVaeda As Date
    Private m_TSTaeda As Date
    Private m_Gruppen As String

    Public Function Delete_ADRESSE(ByVal mADRESSE As Object) As Boolean
        On Error GoTo ErrorHandler

        ' Execute Delete SQL command
        Dim nOLEcommand As OleDbCommand
        ' The key is appended without quotes, so the statement only works if ADadnr converts to a
        ' plain number; Object gives late-bound access, so a missing ADadnr member fails at run
        ' time and lands in ErrorHandler.
        Dim sSQL As String = "DELETE FROM ADRESSE WHERE ADadnr = " & mADRESSE.ADadnr
        nOLEcommand = New OleDbCommand(sSQL, gCnn)

        If Not OleCommand(nOLEcommand, "ADRESSE") Then
            Return False
        End If

        ' SynchCTIfields gets "L" only after OleCommand reported success, so a failed delete
        ' returns False without touching the CTI fields.
        SynchCTIfields(mADRESSE, "L")

        Return True
ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ADRESSE")
        Return False
    End Function

    ''' <summary>
    ''' Rereads the stored row, checks the change stamp, normalises a few fields, rewrites every
    ''' column, then syncs the CTI fields. It may also push changed company phone and fax numbers to
    ''' linked contacts, and a changed ADsube to GFALL_VTL; both follow-ups compare against the
    ''' reread row.
    ''' </summary>
    Public Function Update_ADRESSE(mADRESSE As ADRESSE) As Boolean
        Dim mARTIKEL_W As New ADRESSE

        ' In Abhängigkeit der vorgenommenen Änderungen 
        ' werden folgende Felder ebenfalls aktualisiert:
        ' --> ADadtype --> ADanrede(Code 4)

        ' Lesen der aktuellen Werte um eine allfällige Aktualisierung der Satzdaten
        ' vornehmen zu können
        On Error GoTo ErrorHandler

        ' The reread copy serves two purposes: its stamp for the concurrency check, and its old
        ' ADtelf, ADfaxf and ADsube values for the follow-up updates further down.
        mARTIKEL_W = mARTIKEL_W.Read_ADRESSE(mADRESSE.ADadnr, False)
        ' CheckAEDA compares the stored ADaeda with the one the caller loaded; when it returns
        ' False the method stops before any write.
        If Not CheckAEDA(mARTIKEL_W.mADaeda, mADRESSE.ADaeda) Then
            Return False
        End If

        ' ADloek keeps only "*"; any other value, e.g. "" or "x", is stored as a single space.
        If mADRESSE.ADloek <> "*" Then
            mADRESSE.ADloek = " "
        End If

        ' Aktualisierung von ADadtype in Abhängigkeit des Wertes ADanrede
        mADRESSE.ADadtype = LadeCodebezeichnung_4("ANREDE", mADRESSE.ADanrede, "A")

        ' An empty ADzustaendig is filled with the creating user before it is written.
        If mADRESSE.ADzustaendig = "" Then mADRESSE.ADzustaendig = mADRESSE.ADeruser

        ' Replace gANSI Strings
        Replace_Az(mADRESSE)

        ' Execute Update SQL command
        Dim nOLEcommand As OleDbCommand
        Dim sSQL As String = ""
        ' Every column is rewritten, including ADadnr set to its own value. ADaeda and ADaeuser
        ' take Now and gWinUser, ignoring what mADRESSE holds, while ADerda and ADeruser are
        ' written back as passed. ADbriefa, ADznf1, ADvnf2 and ADsube use gUnicode plus single
        ' quotes instead of gAZ. Dates and booleans go in as their string conversions.
        sSQL = "UPDATE ADRESSE set " &
                "ADadnr = " & gAZ & mADRESSE.ADadnr & gAZ & ", " &
                "ADadtype = " & gAZ & mADRESSE.ADadtype & gAZ & ", " &
                "ADanrede = " & gAZ & mADRESSE.ADanrede & gAZ & ", " &
                "ADbriefa = " & gUnicode & "'" & mADRESSE.ADbriefa & "', " &
                "ADtitel = " & gAZ & mADRESSE.ADtitel & gAZ & ", " &
                "ADtitelB = " & gAZ & mADRESSE.ADtitelB & gAZ & ", " &
                "ADznf1 = " & gUnicode & "'" & mADRESSE.ADznf1 & "', " &
                "ADvnf2 = " & gUnicode & "'" & mADRESSE.ADvnf2 & "', " &
                "ADsube = " & gUnicode & "'" & mADRESSE.ADsube & "', " &
                "ADstrasse = " & gAZ & mADRESSE.ADstrasse & gAZ & ", " &
                "ADstrobjekt = " & gAZ & mADRESSE.ADstrobjekt & gAZ & ", " &
                "ADland = " & gAZ & mADRESSE.ADland & gAZ & ", " &
                "ADplz = " & gAZ & mADRESSE.ADplz & gAZ & ", " &
                "ADort = " & gAZ & mADRESSE.ADort & gAZ & ", " &
                "ADzuskennz = " & gAZ & mADRESSE.ADzuskennz & gAZ & ", " &
                "ADnomail = " & gAZ & mADRESSE.ADnomail & gAZ & ", " &
                "ADledname = " & gAZ & mADRESSE.ADledname & gAZ & ", " &
                "ADberuf = " & gAZ & mADRESSE.ADberuf & gAZ & ", " &
                "ADtelp = " & gAZ & mADRESSE.ADtelp & gAZ & ", " &
                "ADfaxp = " & gAZ & mADRESSE.ADfaxp & gAZ & ", " &
                "ADtelf = " & gAZ & mADRESSE.ADtelf & gAZ & ", " &
                "ADfaxf = " & gAZ & mADRESSE.ADfaxf & gAZ & ", " &
                "ADsipnr = " & gAZ & mADRESSE.ADsipnr & gAZ & ", " &
                "ADmobil1 = " & gAZ & mADRESSE.ADmobil1 & gAZ & ", " &
                "ADmobil2 = " & gAZ & mADRESSE.ADmobil2 & gAZ & ", " &
                "ADgebdatum = " & gAZ & mADRESSE.ADgebdatum & gAZ & ", " &
                "ADfamstand = " & gAZ & mADRESSE.ADfamstand & gAZ & ", " &
                "ADstaatsb = " & gAZ & mADRESSE.ADstaatsb & gAZ & ", " &
                "ADemail = " & gAZ & mADRESSE.ADemail & gAZ & ", " &
                "ADinternet = " & gAZ & mADRESSE.ADinternet & gAZ & ", " &
                "ADfadnr = " & gAZ & mADRESSE.ADfadnr & gAZ & ", " &
                "ADbemerkung = " & gAZ & mADRESSE.ADbemerkung & gAZ & ", " &
                "ADfoto = " & gAZ & mADRESSE.ADfoto & gAZ & ", " &
                "ADbankblz = " & gAZ & mADRESSE.ADbankblz & gAZ & ", " &
                "ADbank = " & gAZ & mADRESSE.ADbank & gAZ & ", " &
                "ADbankbic = " & gAZ & mADRESSE.ADbankbic & gAZ & ", " &
                "ADbankkonto = " & gAZ & mADRESSE.ADbankkonto & gAZ & ", " &
                "ADbankiban = " & gAZ & mADRESSE.ADbankiban & gAZ & ", " &
                "ADfinummer = " & gAZ & mADRESSE.ADfinummer & gAZ & ", " &
                "ADuid = " & gAZ & mADRESSE.ADuid & gAZ & ", " &
                "ADquelle = " & gAZ & mADRESSE.ADquelle & gAZ & ", " &
                "ADfunktion = " & gAZ & mADRESSE.ADfunktion & gAZ & ", " &
                "ADxid = " & gAZ & mADRESSE.ADxid & gAZ & ", " &
                "ADxname = " & gAZ & mADRESSE.ADxname & gAZ & ", " &
                "ADolkentryid = " & gAZ & mADRESSE.ADolkentryid & gAZ & ", " &
                "ADzustaendig = " & gAZ & mADRESSE.ADzustaendig & gAZ & ", " &
                "ADdoklink = " & gAZ & mADRESSE.ADdoklink & gAZ & ", " &
                "ADkonto = " & gAZ & mADRESSE.ADkonto & gAZ & ", " &
                "ADkontoDeb = " & gAZ & mADRESSE.ADkontoDeb & gAZ & ", " &
                "ADdgnr = " & gAZ & mADRESSE.ADdgnr & gAZ & ", " &
                "ADrevCharge = " & gAZ & mADRESSE.ADrevCharge & gAZ & ", " &
                "ADgebort = " & gAZ & mADRESSE.ADgebort & gAZ & ", " &
                "ADsvnr = " & gAZ & mADRESSE.ADsvnr & gAZ & ", " &
                "ADsprache = " & gAZ & mADRESSE.ADsprache & gAZ & ", " &
                "ADdsgvo = " & gAZ & mADRESSE.ADdsgvo & gAZ & ", " &
                "ADloek = " & gAZ & mADRESSE.ADloek & gAZ & ", " &
                "ADaeda = " & gAZ & Now & gAZ & ", " &
                "ADaeuser = " & gAZ & gWinUser & gAZ & ", " &
                "ADerda = " & gAZ & mADRESSE.ADerda & gAZ & ", " &
                "ADeruser = " & gAZ & mADRESSE.ADeruser & gAZ &
                "  WHERE ADadnr = " & mADRESSE.ADadnr

        nOLEcommand = New OleDbCommand(sSQL, gCnn)

        ' If the main update fails, the method returns False before the CTI sync and before either
        ' follow-up update runs.
        If Not OleCommand(nOLEcommand, "ADRESSE") Then
            Return False
        End If

#Region "Synchronisation der CTI-Felder"
        ' "U" marks the CTI sync as an update, as opposed to "L" in Delete_ADRESSE.
        SynchCTIfields(mADRESSE, "U")
#End Region

        ' Both tests are string comparisons, not numeric ones. gADtelUpdate "1" or "2" passes, "0"
        ' does not. ADanrede "3" passes, but "10" fails because "1" sorts before "2".
        If gADtelUpdate > "0" And mADRESSE.ADanrede > "2" Then
            ' Propagation happens only when the company phone or fax differs from the stored row.
            If (mARTIKEL_W.ADtelf <> mADRESSE.ADtelf Or mARTIKEL_W.ADfaxf <> mADRESSE.ADfaxf) Then
                ' Targets rows whose ADfadnr points to this address and that still carry the old
                ' number. The old number is bound to the "?" parameter, with an empty string used
                ' when it is Nothing.
                sSQL = "UPDATE ADRESSE set " & _
                       "ADtelf='" & mADRESSE.ADtelf & "' " & _
                       "WHERE ADfadnr = " & mADRESSE.ADadnr & " AND ADtelf = ?"

                Dim nOLEcommand1 As OleDbCommand = New OleDbCommand(sSQL, gCnn)
                nOLEcommand1.Parameters.AddWithValue("@ADtelf", If(mARTIKEL_W.ADtelf, ""))
                Dim sSQL1 As String = "UPDATE ADRESSE set " & _
                       "ADfaxf='" & mADRESSE.ADfaxf & "' " & _
                       "WHERE ADfadnr = " & mADRESSE.ADadnr & " AND ADfaxf = ?"

                ' Both commands are always built. When only one number changed, the other command
                ' rewrites the unchanged value onto itself.
                Dim nOLEcommand2 As OleDbCommand = New OleDbCommand(sSQL1, gCnn)
                nOLEcommand2.Parameters.AddWithValue("@ADfaxf", If(mARTIKEL_W.ADfaxf, ""))
                ' "1" asks the user first; "2" runs both commands silently. Any other value above
                ' "0", e.g. "3", builds the commands but runs neither. OleCommand results are
                ' ignored here, so a failure does not change the return value.
                Select Case gADtelUpdate
                    Case "1"
                        If MsgBox("Sollen die neue Firmentelefon- bzw. Faxnummer " & vbCrLf & "in allen Kontakten aktualisiert werden ?", vbYesNo, "Änderung Telefonnummer") = vbYes Then
                            OleCommand(nOLEcommand1, "ADRESSE")
                            OleCommand(nOLEcommand2, "ADRESSE")
                        End If
                    Case "2"
                        OleCommand(nOLEcommand1, "ADRESSE")
                        OleCommand(nOLEcommand2, "ADRESSE")
                End Select

            End If
        End If

        ' ADsube is compared after Replace_Az has run on mADRESSE. When it differs from the stored
        ' value, GFVsort is updated in every GFALL_VTL row for this address; the result of that
        ' update is ignored.
        If mADRESSE.ADsube <> mARTIKEL_W.ADsube Then
            ' Ist der aktuelle Kontakt in der Variantenliste beinhaltet,
            ' so wird die geänderte Suchbegriff auch hier aktualisiert
            sSQL = "UPDATE GFALL_VTL SET " & _
                    "GFVsort = " & gAZ & mADRESSE.ADsube & gAZ &
                    " WHERE GFVadnr = " & mADRESSE.ADadnr

            Dim nOLEcommand4 As OleDbCommand = New OleDbCommand(sSQL, gCnn)
            OleCommand(nOLEcommand4, "GFALL_VTL")
        End If


        Return True
ErrorHandler:
        ' Changes already executed before the error, including the main update and CTI sync, stay
        ' in place even though False is returned.
        MsgBox(Err.Number & " " & Err.Description,
               MsgBoxStyle.Critical, "Fehler in Update ADRESSE")
        Return False
    End Function

    ''' <summary>
    ''' Writes only ADaeuser and ADaeda, taken from mADRESSE rather than Now and gWinUser. There is
    ''' no CheckAEDA check and no CTI sync, so the caller decides the stamp values.
    ''' </summary>
    Public Function Update_ADRESSE_aeda(mADRESSE As ADRESSE) As Boolean
        Dim mARTIKEL_W As New ADRESSE
        On Error GoTo ErrorHandler

        ' Execute Update SQL command
        Dim nOLEcommand As OleDbCommand
        Dim sSQL As String = ""
        sSQL = "UPDATE ADRESSE set " &
         "ADaeuser = " & gAZ & mADRESSE.ADaeuser & gAZ & ", " &
         "ADaeda = " & gAZ & mADRESSE.ADaeda & gAZ &
         "  WHERE ADadnr = " & mADRESSE.ADadnr

        nOLEcommand = New OleDbCommand(sSQL, gCnn)

        If Not OleCommand(nOLEcommand, "ADRESSE") Then
            Return False
        End If

        Return True
ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ADRESSE_aeda")
        Return False
    End Function
    ''' <summary>
    ''' This overload behaves the same way but builds the command on the passed nCnnThread
    ''' connection instead of gCnn.
    ''' </summary>
    Public Function Update_ADRESSE_aeda(mADRESSE As ADRESSE, nCnnThread As OleDbConnection) As Boolean
        Dim mARTIKEL_W As New ADRESSE
        On Error GoTo ErrorHandler

        ' Execute Update SQL command
        Dim nOLEcommand As OleDbCommand
        Dim sSQL As String = ""
        sSQL = "UPDATE ADRESSE set " &
         "ADaeuser = " & gAZ & mADRESSE.ADaeuser & gAZ & ", " &
         "ADaeda = " & gAZ & mADRESSE.ADaeda & gAZ &
         "  WHERE ADadnr = " & mADRESSE.ADadnr

        nOLEcommand = New OleDbCommand(sSQL, nCnnThread)

        If Not OleCommand(nOLEcommand, "ADRESSE") Then
            Return False
        End If

        Return True
ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ADRESSE_aeda")
        Return False
    End Function
    ''' <summary>
    ''' Writes only ADbemerkung, ADemail and ADnomail, stamping ADaeda with Now and ADaeuser with
    ''' the fixed user "NLT". There is no CheckAEDA check and no CTI sync.
    ''' </summary>
    Public Function Update_ADRESSE_NLT(mADRESSE As ADRESSE) As Boolean
        Dim mARTIKEL_W As New ADRESSE

        On Error GoTo ErrorHandler

        ' Address number 0 returns True without touching the database, so callers without a linked
        ' address see success.
        If mADRESSE.ADadnr = 0 Then
            'kein Adressbezug
            Return True
        End If

        ' Execute Update SQL command
        Dim nOLEcommand As OleDbCommand
        Dim sSQL As String = ""
        ' OleDb binds "?" placeholders by position, so the AddWithValue calls below must stay in
        ' placeholder order: ADbemerkung first, then ADemail.
        sSQL = "UPDATE ADRESSE set " &
        "ADbemerkung = ?, " &
         "ADaeda = " & gAZ & Now & gAZ & ", " &
         "ADaeuser = " & gAZ & "NLT" & gAZ & ", " &
         "ADemail = ?, " &
         "ADnomail = " & gAZ & mADRESSE.ADnomail & gAZ &
         "  WHERE ADadnr = " & mADRESSE.ADadnr

        nOLEcommand = New OleDbCommand(sSQL, gCnn)
        ' A Nothing value is bound as an empty string.
        nOLEcommand.Parameters.AddWithValue("@ADbemerkung", If(mADRESSE.ADbemerkung, ""))
        nOLEcommand.Parameters.AddWithValue("@ADemail", If(mADRESSE.ADemail, ""))

        If Not OleCommand(nOLEcommand, "ADRESSE") Then
            Return False
        End If

        Return True
ErrorHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ADRESSE_NLT")
        Return False
    End Function
End Class
