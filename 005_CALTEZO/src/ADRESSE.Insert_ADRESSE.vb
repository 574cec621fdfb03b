Imports GCON
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Partial Public Class ADRESSE
    ''' <summary>
    ''' Normalises and defaults fields on the passed record, writes it as one new ADRESSE row and
    ''' returns True only when the insert and the follow-up sync both finish without a runtime
    ''' error. ADRESSE is a class, so the caller's object keeps every default set here.
    ''' </summary>
    Public Function Insert_ADRESSE(mADRESSE As ADRESSE) As Boolean
        '72 Fertig
        On Error GoTo ERRORHANDLER
        ' Any value other than "*", including empty, becomes a single space, so the column only
        ' ever receives "*" or " ".
        If mADRESSE.ADloek <> "*" Then mADRESSE.ADloek = " "

        Call Replace_Az(mADRESSE)


        ' An unset Date equals Nothing (01/01/0001), and 12/30/1899 is the OLE Automation zero
        ' date, so both count as "never created". Only then are the creation stamp and the user in
        ' gWinUser set.
        If mADRESSE.ADerda = Nothing Or mADRESSE.ADerda = #12/30/1899# Then
            mADRESSE.ADerda = Now
            mADRESSE.ADeruser = gWinUser
        End If
        ' An unset change stamp copies the creation pair, so a fresh record starts with identical
        ' creation and change values. This depends on the creation block above running first.
        If mADRESSE.ADaeda = Nothing Or mADRESSE.ADaeda = #12/30/1899# Then
            mADRESSE.ADaeda = mADRESSE.ADerda
            mADRESSE.ADaeuser = mADRESSE.ADeruser
        End If
        ' ADadtype is always overwritten with the "ANREDE" lookup for ADanrede, so any type the
        ' caller set is discarded.
        mADRESSE.ADadtype = A_BO.LadeCodebezeichnung_4("ANREDE", mADRESSE.ADanrede, "A")
        ' This runs after the creation stamp, so an empty responsible field on a new record falls
        ' back to the gWinUser value set above.
        If mADRESSE.ADzustaendig = "" Then mADRESSE.ADzustaendig = mADRESSE.ADeruser
        Dim SQL As String
        ' The VALUES order must match the column list one for one; a column added on one side only
        ' shifts every later value. Text is wrapped in gAZ, or in gUnicode plus quotes for the
        ' name fields. ADnomail is inserted without delimiters, so its text form must already be a
        ' valid SQL literal. Dates are concatenated through implicit string conversion, so their
        ' text follows the current culture.
        SQL = "INSERT INTO " &
              "ADRESSE (ADadnr, ADadtype, ADanrede, ADbriefa, ADtitel, ADtitelB, ADznf1, ADvnf2, ADsube, ADstrasse, ADstrobjekt, ADland, ADplz, ADort, ADzuskennz, ADnomail, ADledname, ADberuf, ADtelp, ADfaxp, ADtelf, ADfaxf, ADsipnr, ADmobil1, ADmobil2, ADgebdatum, ADfamstand, ADstaatsb, ADemail, ADinternet, ADfadnr, ADbemerkung, ADfoto, ADbankblz, ADbank, ADbankbic, ADbankkonto, ADbankiban, ADfinummer, ADuid, ADquelle, ADfunktion, ADxid, ADxname, ADolkentryid, ADzustaendig, ADdoklink, ADkonto, ADkontoDeb, ADdgnr, ADrevCharge, ADgebort, ADsvnr, ADsprache, ADdsgvo, ADloek, ADaeda, ADaeuser, ADerda, ADeruser) " &
              "VALUES (" &
              gAZ & mADRESSE.ADadnr & gAZ & ", " &
              gAZ & mADRESSE.ADadtype & gAZ & ", " &
              gAZ & mADRESSE.ADanrede & gAZ & ", " &
              gUnicode & "'" & mADRESSE.ADbriefa & "', " &
              gAZ & mADRESSE.ADtitel & gAZ & ", " &
              gAZ & mADRESSE.ADtitelB & gAZ & ", " &
              gUnicode & "'" & mADRESSE.ADznf1 & "', " &
              gUnicode & "'" & mADRESSE.ADvnf2 & "', " &
              gUnicode & "'" & mADRESSE.ADsube & "', " &
              gAZ & mADRESSE.ADstrasse & gAZ & ", " &
              gAZ & mADRESSE.ADstrobjekt & gAZ & ", " &
              gAZ & mADRESSE.ADland & gAZ & ", " &
              gAZ & mADRESSE.ADplz & gAZ & ", " &
              gAZ & mADRESSE.ADort & gAZ & ", " &
              gAZ & mADRESSE.ADzuskennz & gAZ & ", " &
              mADRESSE.ADnomail & ", " &
              gAZ & mADRESSE.ADledname & gAZ & ", " &
              gAZ & mADRESSE.ADberuf & gAZ & ", " &
              gAZ & mADRESSE.ADtelp & gAZ & ", " &
              gAZ & mADRESSE.ADfaxp & gAZ & ", " &
              gAZ & mADRESSE.ADtelf & gAZ & ", " &
              gAZ & mADRESSE.ADfaxf & gAZ & ", " &
              gAZ & mADRESSE.ADsipnr & gAZ & ", " &
              gAZ & mADRESSE.ADmobil1 & gAZ & ", " &
              gAZ & mADRESSE.ADmobil2 & gAZ & ", " &
              gAZ & mADRESSE.ADgebdatum & gAZ & ", " &
              gAZ & mADRESSE.ADfamstand & gAZ & ", " &
              gAZ & mADRESSE.ADstaatsb & gAZ & ", " &
              gAZ & mADRESSE.ADemail & gAZ & ", " &
              gAZ & mADRESSE.ADinternet & gAZ & ", " &
              gAZ & mADRESSE.ADfadnr & gAZ & ", " &
              gAZ & mADRESSE.ADbemerkung & gAZ & ", " &
              gAZ & mADRESSE.ADfoto & gAZ & ", " &
              gAZ & mADRESSE.ADbankblz & gAZ & ", " &
              gAZ & mADRESSE.ADbank & gAZ & ", " &
              gAZ & mADRESSE.ADbankbic & gAZ & ", " &
              gAZ & mADRESSE.ADbankkonto & gAZ & ", " &
              gAZ & mADRESSE.ADbankiban & gAZ & ", " &
              gAZ & mADRESSE.ADfinummer & gAZ & ", " &
              gAZ & mADRESSE.ADuid & gAZ & ", " &
              gAZ & mADRESSE.ADquelle & gAZ & ", " &
              gAZ & mADRESSE.ADfunktion & gAZ & ", " &
              gAZ & mADRESSE.ADxid & gAZ & ", " &
              gAZ & mADRESSE.ADxname & gAZ & ", " &
              gAZ & mADRESSE.ADolkentryid & gAZ & ", " &
              gAZ & mADRESSE.ADzustaendig & gAZ & ", " &
              gAZ & mADRESSE.ADdoklink & gAZ & ", " &
              gAZ & mADRESSE.ADkonto & gAZ & ", " &
              gAZ & mADRESSE.ADkontoDeb & gAZ & ", " &
              gAZ & mADRESSE.ADdgnr & gAZ & ", " &
              gAZ & mADRESSE.ADrevCharge & gAZ & ", " &
              gAZ & mADRESSE.ADgebort & gAZ & ", " &
              gAZ & mADRESSE.ADsvnr & gAZ & ", " &
              gAZ & mADRESSE.ADsprache & gAZ & ", " &
              gAZ & mADRESSE.ADdsgvo & gAZ & ", " &
              gAZ & mADRESSE.ADloek & gAZ & ", " &
              gAZ & mADRESSE.ADaeda & gAZ & ", " &
              gAZ & mADRESSE.ADaeuser & gAZ & ", " &
              gAZ & mADRESSE.ADerda & gAZ & ", " &
              gAZ & mADRESSE.ADeruser & gAZ & ")"

        ' The command runs on the shared connection gCnn.
        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(SQL, gCnn)

        ' If OleCommand reports failure, the method returns False and the CTI sync below is
        ' skipped.
        If Not syFunktionen.OleCommand(cmd, "ADRESSE") Then Return False
        ' The sync is passed "I" and runs only after the insert succeeded.
        Call A_BO.SynchCTIfields(mADRESSE, "I")
        Return True

' Any runtime error from the steps above lands here, including one from the sync. In that case the
' result is False even though the row was already written.
ERRORHANDLER:
        'ist zum Handlen von Ausnahmefehlern vorgesehen,
        'welche entweder spezifisch oder unspezifisch sein können.
        If DupKeyError(Err.Description) = True Then
            ' DupKeyError inspects only the error text to pick this message over the generic one.
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ADRESSE")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ADRESSE")
        End If
        Return False
    End Function

End Class
