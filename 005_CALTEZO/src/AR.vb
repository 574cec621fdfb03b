' Holds one row of the AR table, plus display values joined from ADRESSE and PROJEKT, and reads,
' inserts, updates and deletes that row over the shared connection gCnn. Numeric, date and decimal
' values are concatenated into the SQL text between gAZ, while most text columns go through
' positional "?" parameters that AddTextParameter appends in the same order as the placeholders.
' Insert_AR and Update_AR keep an FIBU row with FIBkzEA "A" in step when the program options
' PARFB1.x2 or PARFB1.x3 are "J", and Delete_AR removes such rows without checking the options.
' Update_AR first loads the stored row through Read_AR so that CheckAEDA can compare change stamps
' before anything is written. Every method catches errors with On Error, shows a message box and
' falls back to the function's default result.
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen


Public Class AR
    ''' <summary>
    ''' Each mARK field backs the public property of the same name without the m, and each matches
    ''' an AR column that Insert_AR, Update_AR and Read_AR move one to one. ARKarechnungsnr is the
    ''' key used in every WHERE clause of this class.
    ''' </summary>
    Private mARKarechnungsnr As Long
    Private mARKvertragsnr As Long
    Private mARKadnr As Long
    Private mARKadnr2 As Long
    Private mARKprojektnr As Long
    Private mARKbelegnummer As String
    Private mARKvertragsart As String
    Private mARKsteuertyp As String
    Private mARKdatum As Date
    Private mARKnetto As Decimal
    Private mARKmwstproz As Decimal
    Private mARKmwst As Decimal
    Private mARKbrutto As Decimal
    Private mARKfaelligtext As String
    Private mARKfaellig As Date
    Private mARKbezahlt As Decimal
    Private mARKdatbezahlt As Date
    Private mARKoffen As Decimal
    ''' <summary>
    ''' Declared Boolean but exposed through an Integer property, so the value passes through VB's
    ''' Boolean/Integer conversion in both directions (see ARKausbuchkz).
    ''' </summary>
    Private mARKausbuchkz As Boolean
    ''' <summary>
    ''' Same Boolean-behind-Integer arrangement as mARKausbuchkz; the SQL builders concatenate the
    ''' converted Integer without gAZ around it.
    ''' </summary>
    Private mARKmahnsperre As Boolean
    Private mARKmahnstufe As String
    Private mARKmahndatum As Date
    Private mARKstoreid As Long
    Private mARKstoreid2 As Long
    Private mARKgfnummer As Long
    Private mARKgfnrpos As Long
    Private mARKstatus As String
    Private mARKrechart As String
    Private mARKazok As String
    Private mARKlzr As String
    Private mARKskonto As Decimal
    Private mARKrabatt As Decimal
    Private mARKktext As String
    Private mARKftext As String
    Private mARKbenutzerfuer As String
    Private mARKleistungszeitraum As String
    Private mARKbuchkz As String
    Private mARKrekreis As String
    Private mARKeinbehalt As Decimal
    Private mARKeinbehaltproz As Decimal
    ''' <summary>
    ''' Holds either "*" or a single space once Insert_AR or Update_AR has normalised it.
    ''' </summary>
    Private mARKloek As String
    ''' <summary>
    ''' Change stamp that Update_AR hands to CheckAEDA; it must keep the value Read_AR loaded, or
    ''' the check compares against the wrong stamp.
    ''' </summary>
    Private mARKaeda As Date
    Private mARKaeuser As String
    Private mARKerda As Date
    Private mARKeruser As String
    Private mARKmandant As String
    Private mARKvbkSF As String
    ''' <summary>
    ''' The underscore-prefixed fields are not AR columns and are never written back by the methods
    ''' here. Read_AR fills only m_ADsube, m_ADsube2, m_PJname and m_PJwcd, from its joins.
    ''' </summary>
    Private m_ADsube As String
    Private m_ADsube2 As String
    Private m_PJname As String
    Private m_PJkurzzeichen As String
    Private m_PJbereich As String
    Private m_PJland As String
    Private m_Docs As Long
    Private mARKuser As String
    Private mARKbereich As String
    Private mARKthz As Long
    Private mARKernr As Long
    Private m_PJwcd As String
    Private m_PJsachb As String
    Private m_PJmandant As String
    Private m_KVKtops As String
    Private mARKkzEM As String
    Private mARKsplit As String
    Private mARKpm As Integer

    ''' <summary>
    ''' Deletes the AR row with the given invoice number, then the FIBU rows with FIBkzEA 'A' that
    ''' carry the same contract and invoice number. mAR is late-bound, so any object exposing
    ''' ARKarechnungsnr and ARKvertragsnr can be passed. The two statements run as separate
    ''' commands: if the AR delete succeeds and the FIBU delete then fails, the AR row is already
    ''' gone and the function returns False.
    ''' </summary>
    Public Function Delete_AR(ByVal mAR As Object) As Boolean
        On Error GoTo Err_Renamed
        Dim myCommand As OleDbCommand
        Dim OleSql As String
        OleSql = "DELETE FROM AR WHERE ARKarechnungsnr = " & mAR.ARKarechnungsnr
        myCommand = New OleDbCommand(OleSql, gCnn)
        ' A False result from OleCommand stops here, so no FIBU rows are touched when the AR
        ' delete fails.
        If Not OleCommand(myCommand, "AR") Then Return False

        ' Unlike Insert_AR and Update_AR, this step does not look at PARFB1.x2 or x3, so matching
        ' FIBU rows are removed whatever the options say.
        OleSql = "DELETE FROM FIBU WHERE FIBkzEA = 'A' and FIBvertragsnr = " & mAR.ARKvertragsnr & " AND FIBarechnungsnr = " & mAR.ARKarechnungsnr
        myCommand = New OleDbCommand(OleSql, gCnn)
        If Not OleCommand(myCommand, "FIB") Then Return False

        Delete_AR = True
        Exit Function
Err_Renamed:
        ' The result is never set on this path, so the function returns its Boolean default of
        ' False after the message.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_AR")
    End Function

    ''' <summary>
    ''' Rewrites every stored column of the row keyed by mAR.ARKarechnungsnr after an optimistic
    ''' change-stamp check, then brings the matching FIBU row in line when the options ask for it.
    ''' mAR is a reference type, so the loek normalisation and Replace_Az change the caller's object
    ''' as well.
    ''' </summary>
    Public Function Update_AR(ByVal mAR As AR) As Boolean
        On Error GoTo Err_Renamed
        Dim myCommand As OleDbCommand
        Dim OleSql As String
        Dim mOldAR As New AR
        Dim h_FIB As FIBU

        ' Loads the row as stored now. If the invoice number no longer exists, Read_AR returns
        ' Nothing, the field access on the next line raises, and the error handler reports it and
        ' returns False.
        mOldAR = mOldAR.Read_AR(mAR.ARKarechnungsnr)

        ' CheckAEDA receives the stored ARKaeda and the caller's copy; mOldAR's private field is
        ' reachable because both objects are of this class. On False nothing is written, FIBU
        ' included.
        If Not CheckAEDA(mOldAR.mARKaeda, mAR.ARKaeda) Then
            Update_AR = False
            Exit Function
        End If

        '21.04.2021
        If mAR.ARKloek <> "*" Then
            ' Any value other than "*" becomes one space. For example "", Nothing or "x" all end
            ' up as " ", because VB treats Nothing as "" in the comparison.
            mAR.ARKloek = " "
        End If

        ' Runs after the loek step, so a double quote in ARKloek would already have been replaced
        ' by the space.
        mAR = Replace_Az(mAR)
        ' The key column is SET to its own value. ARKaeda always becomes Now, whatever the caller
        ' held. ARKerda is written back from the object, so it survives only if the caller kept
        ' the value Read_AR loaded. There are 24 "?" placeholders, matched one to one by the
        ' AddTextParameter calls that follow.
        OleSql = "UPDATE AR set ARKarechnungsnr = " &
        gAZ & mAR.ARKarechnungsnr & gAZ & ", " &
        "ARKvertragsnr = " & gAZ & mAR.ARKvertragsnr & gAZ & ", " &
        "ARKadnr = " & gAZ & mAR.ARKadnr & gAZ & ", " &
        "ARKadnr2 = " & gAZ & mAR.ARKadnr2 & gAZ & ", " &
        "ARKprojektnr = " & gAZ & mAR.ARKprojektnr & gAZ & ", " &
        "ARKbelegnummer = ?, " &
        "ARKvertragsart = ?, " &
        "ARKsteuertyp = ?, " &
        "ARKdatum = " & gAZ & mAR.ARKdatum & gAZ & ", " &
        "ARKnetto = " & gAZ & StrFld(mAR.ARKnetto) & gAZ & ", " &
        "ARKmwstproz = " & gAZ & StrFld(mAR.ARKmwstproz) & gAZ & ", " &
        "ARKmwst = " & gAZ & StrFld(mAR.ARKmwst) & gAZ & ", " &
        "ARKbrutto = " & gAZ & StrFld(mAR.ARKbrutto) & gAZ & ", " &
        "ARKfaelligtext = ?, " &
        "ARKfaellig = " & gAZ & mAR.ARKfaellig & gAZ & ", " &
        "ARKbezahlt = " & gAZ & StrFld(mAR.ARKbezahlt) & gAZ & ", " &
        "ARKdatbezahlt = " & gAZ & mAR.ARKdatbezahlt & gAZ & ", " &
        "ARKoffen = " & gAZ & StrFld(mAR.ARKoffen) & gAZ & ", " &
        "ARKausbuchkz = " & mAR.ARKausbuchkz & ", " &
        "ARKmahnsperre = " & mAR.ARKmahnsperre & ", " &
        "ARKmahnstufe = ?, " &
        "ARKmahndatum = " & gAZ & mAR.ARKmahndatum & gAZ & ", " &
        "ARKgfnummer = " & gAZ & mAR.ARKgfnummer & gAZ & ", " &
        "ARKgfnrpos = " & gAZ & mAR.ARKgfnrpos & gAZ & ", " &
        "ARKstoreid = " & gAZ & mAR.ARKstoreid & gAZ & ", " &
        "ARKstoreid2 = " & gAZ & mAR.ARKstoreid2 & gAZ & ", " &
        "ARKstatus = ?, " &
        "ARKrechart = ?, " &
        "ARKazok = ?, " &
        "ARKlzr = ?, " &
        "ARKskonto = " & gAZ & StrFld(mAR.ARKskonto) & gAZ & ", " &
        "ARKrabatt = " & gAZ & StrFld(mAR.ARKrabatt) & gAZ & ", " &
        "ARKktext = ?, " &
        "ARKftext = ?, " &
        "ARKbenutzerfuer = ?, " &
        "ARKleistungszeitraum = ?, " &
        "ARKbuchkz  = ?, " &
        "ARKrekreis = ?, " &
        "ARKmandant = ?, " &
        "ARKvbkSF = ?, " &
        "ARKeinbehalt = " & gAZ & StrFld(mAR.ARKeinbehalt) & gAZ & ", " &
        "ARKeinbehaltproz = " & gAZ & StrFld(mAR.ARKeinbehaltproz) & gAZ & ", " &
        "ARKbereich = ?, " &
        "ARKthz = " & gAZ & mAR.ARKthz & gAZ & ", " &
        "ARKernr = " & gAZ & mAR.ARKernr & gAZ & ", " &
        "ARKuser = ?, " &
        "ARKkzEM  = ?, " &
        "ARKsplit = ?, " &
        "ARKpm = " & gAZ & mAR.ARKpm & gAZ & ", " &
        "ARKloek = ?, " &
        "ARKaeda = " & gAZ & Now & gAZ & ", " &
        "ARKaeuser = ?, " &
        "ARKerda = " & gAZ & mAR.ARKerda & gAZ & ", " &
        "ARKeruser = ?  " &
        "WHERE ARKarechnungsnr = " & mAR.ARKarechnungsnr

        myCommand = New OleDbCommand(OleSql, gCnn)
        ' OLE DB binds "?" by position, not by name, so this call order must follow the
        ' placeholder order in the SQL above. A new text column needs its AddTextParameter
        ' inserted at the matching position.
        AddTextParameter(myCommand, mAR.ARKbelegnummer)
        AddTextParameter(myCommand, mAR.ARKvertragsart)
        AddTextParameter(myCommand, mAR.ARKsteuertyp)
        AddTextParameter(myCommand, mAR.ARKfaelligtext)
        AddTextParameter(myCommand, mAR.ARKmahnstufe)
        AddTextParameter(myCommand, mAR.ARKstatus)
        AddTextParameter(myCommand, mAR.ARKrechart)
        AddTextParameter(myCommand, mAR.ARKazok)
        AddTextParameter(myCommand, mAR.ARKlzr)
        AddTextParameter(myCommand, mAR.ARKktext)
        AddTextParameter(myCommand, mAR.ARKftext)
        AddTextParameter(myCommand, mAR.ARKbenutzerfuer)
        AddTextParameter(myCommand, mAR.ARKleistungszeitraum)
        AddTextParameter(myCommand, mAR.ARKbuchkz)
        AddTextParameter(myCommand, mAR.ARKrekreis)
        AddTextParameter(myCommand, mAR.ARKmandant)
        AddTextParameter(myCommand, mAR.ARKvbkSF)
        AddTextParameter(myCommand, mAR.ARKbereich)
        AddTextParameter(myCommand, mAR.ARKuser)
        AddTextParameter(myCommand, mAR.ARKkzEM)
        AddTextParameter(myCommand, mAR.ARKsplit)
        AddTextParameter(myCommand, mAR.ARKloek)
        ' Fills the ARKaeuser placeholder with the current Windows user rather than mAR.ARKaeuser.
        AddTextParameter(myCommand, gWinUser)
        AddTextParameter(myCommand, mAR.ARKeruser)
        ' A failed AR update returns False before FIBU is touched, so FIBU is only changed after
        ' the AR row has been written.
        If Not OleCommand(myCommand, "AR") Then Return False

        '-------Update der FIBU vorhanden-------------------
        'Optionsfeld MITBUCHEN FIBU und Vertragsart = 1 (FB2) oder andere Verträge (FB1)
        If (Programmoptionen.PARFB1.x2 = "J" And mAR.ARKvertragsart = "1") Or
            (Programmoptionen.PARFB1.x3 = "J" And mAR.ARKvertragsart <> "1") Then
            ' Reached when the options ask for FIBU booking: PARFB1.x2 governs contract type "1"
            ' and PARFB1.x3 all other types. With x2 = "J" and x3 = "N", type "1" is synchronised
            ' and type "2" is not.
            h_FIB = New FIBU
            With h_FIB
                .FIBkzEA = "A"
                .FIBarechnungsnr = mAR.ARKarechnungsnr
                .FIBvertragsnr = mAR.ARKvertragsnr
            End With
            ' The lookup object carries only FIBkzEA, FIBarechnungsnr and FIBvertragsnr; a Nothing
            ' result means there is no FIBU row to adjust and the sync is skipped.
            h_FIB = h_FIB.Read_FIBU(h_FIB)
            If Not IsNothing(h_FIB) Then
                ' Status "4" removes the FIBU row instead of updating it. The Boolean results of
                ' Delete_FIBU and Update_FIBU are not checked, so Update_AR still returns True
                ' here.
                If mAR.ARKstatus = "4" Then
                    h_FIB.Delete_FIBU(h_FIB)
                Else
                    h_FIB.FIBprojektnr = mAR.ARKprojektnr
                    h_FIB.FIBadnr = mAR.ARKadnr
                    ' The FIBU balance follows the gross amount; project and address numbers are
                    ' copied alongside it.
                    h_FIB.FIBsaldo = mAR.ARKbrutto
                    h_FIB.Update_FIBU(h_FIB)
                End If
            End If
        End If

        Update_AR = True
        Exit Function
Err_Renamed:
        ' The result is never set on this path, so the function returns False after the message.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update AR")
    End Function

    ''' <summary>
    ''' Writes only ARKbuchkz and copies it into FIBgebucht of the matching FIBU row. Unlike
    ''' Update_AR, there is no change-stamp check and no look at PARFB1.x2 or x3.
    ''' </summary>
    Public Function Update_AR_FB(ByVal mAR As AR) As Boolean
        On Error GoTo Err_Renamed
        Dim myCommand As OleDbCommand
        Dim OleSql As String
        Dim mOldAR As New AR
        Dim h_FIB As FIBU

        OleSql = "UPDATE AR set ARKbuchkz  = ?  " &
        "WHERE ARKarechnungsnr = " & mAR.ARKarechnungsnr

        myCommand = New OleDbCommand(OleSql, gCnn)
        AddTextParameter(myCommand, mAR.ARKbuchkz)
        ' A failed AR write returns False before the FIBU row is read.
        If Not OleCommand(myCommand, "AR") Then Return False

        '-------Update der FIBU vorhanden-------------------
        h_FIB = New FIBU
        With h_FIB
            .FIBkzEA = "A"
            .FIBarechnungsnr = mAR.ARKarechnungsnr
            .FIBvertragsnr = mAR.ARKvertragsnr
        End With
        ' A Nothing result leaves FIBU untouched, but the function still returns True because the
        ' AR column was written.
        h_FIB = h_FIB.Read_FIBU(h_FIB)

        If Not IsNothing(h_FIB) Then
            h_FIB.FIBgebucht = mAR.ARKbuchkz
            ' Value "9" also stamps the FIBU row with the Windows user, the current time and
            ' FIBkzman "J". Other values only change FIBgebucht.
            If h_FIB.FIBgebucht = "9" Then
                h_FIB.FIBuser = gWinUser
                h_FIB.FIBdatum = Now
                h_FIB.FIBkzman = "J"
            End If
            ' The result of Update_FIBU is ignored, so a failure here does not change the True
            ' result.
            h_FIB.Update_FIBU(h_FIB)
        End If
        Update_AR_FB = True
        Exit Function
Err_Renamed:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update AR")
    End Function

    ''' <summary>
    ''' Updates ARKbereich and ARKbuchkz as parameters and the four numeric ids concatenated, keyed
    ''' by invoice number. No FIBU sync and no change-stamp check take place.
    ''' </summary>
    Public Function Update_AR_GF(ByVal mAR As AR) As Boolean
        On Error GoTo Err_Renamed
        Dim myCommand As OleDbCommand
        Dim OleSql As String
        Dim mOldAR As New AR

        OleSql = "UPDATE AR set ARKbereich = ?" &
            ", ARKbuchkz = ?" &
            ", ARKgfnummer = " & gAZ & mAR.ARKgfnummer & gAZ &
            ", ARKgfnrpos = " & gAZ & mAR.ARKgfnrpos & gAZ &
            ", ARKstoreid = " & gAZ & mAR.ARKstoreid & gAZ &
            ", ARKstoreid2 = " & gAZ & mAR.ARKstoreid2 & gAZ &
            " WHERE ARKarechnungsnr = " & mAR.ARKarechnungsnr

        myCommand = New OleDbCommand(OleSql, gCnn)
        ' Two placeholders, bound in order: ARKbereich first, then ARKbuchkz.
        AddTextParameter(myCommand, mAR.ARKbereich)
        AddTextParameter(myCommand, mAR.ARKbuchkz)
        If Not OleCommand(myCommand, "AR") Then Return False

        Update_AR_GF = True
        Exit Function
Err_Renamed:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update AR_GF")
    End Function

    ''' <summary>
    ''' Sets only ARKazok, bound as a single parameter; ARKaeda is left unchanged.
    ''' </summary>
    Public Function Update_AR_azok(ByVal mAR As AR) As Boolean
        On Error GoTo Err_Renamed
        Dim myCommand As OleDbCommand
        Dim OleSql As String
        Dim mOldAR As New AR

        OleSql = "UPDATE AR set ARKazok = ?" &
            " WHERE ARKarechnungsnr = " & mAR.ARKarechnungsnr

        myCommand = New OleDbCommand(OleSql, gCnn)
        AddTextParameter(myCommand, mAR.ARKazok)
        If Not OleCommand(myCommand, "AR") Then Return False

        Update_AR_azok = True
        Exit Function
Err_Renamed:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update_AR_azok")
    End Function

    ''' <summary>
    ''' Sets only ARKuser, bound as a single parameter; ARKaeda is left unchanged.
    ''' </summary>
    Public Function Update_AR_user(ByVal mAR As AR) As Boolean
        On Error GoTo Err_Renamed
        Dim myCommand As OleDbCommand
        Dim OleSql As String
        Dim mOldAR As New AR

        OleSql = "UPDATE AR set ARKuser = ?" &
            " WHERE ARKarechnungsnr = " & mAR.ARKarechnungsnr

        myCommand = New OleDbCommand(OleSql, gCnn)
        AddTextParameter(myCommand, mAR.ARKuser)
        If Not OleCommand(myCommand, "AR") Then Return False

        Update_AR_user = True
        Exit Function
Err_Renamed:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update_AR_user")
    End Function

    ''' <summary>
    ''' Sets only ARKernr. The value is numeric and concatenated between gAZ, so no parameter is
    ''' added.
    ''' </summary>
    Public Function Update_AR_ARKernr(ByVal mAR As AR) As Boolean
        On Error GoTo Err_Renamed
        Dim myCommand As OleDbCommand
        Dim OleSql As String
        Dim mOldAR As New AR

        OleSql = "UPDATE AR set ARKernr = " & gAZ & mAR.ARKernr & gAZ &
            " WHERE ARKarechnungsnr = " & mAR.ARKarechnungsnr

        myCommand = New OleDbCommand(OleSql, gCnn)
        If Not OleCommand(myCommand, "AR") Then Return False

        Update_AR_ARKernr = True
        Exit Function
Err_Renamed:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update_AR_ARKernr")
    End Function

    ''' <summary>
    ''' Takes raw values instead of an AR object. nRenr selects the row, nBeleg fills ARKbelegnummer
    ''' and nKreis fills ARKrekreis, in that placeholder order.
    ''' </summary>
    Public Function Update_AR_beleg(ByVal nRenr As Long, ByVal nBeleg As String, ByVal nKreis As String) As Boolean
        On Error GoTo Err_Renamed
        Dim myCommand As OleDbCommand
        Dim OleSql As String
        Dim mOldAR As New AR

        OleSql = "UPDATE AR set ARKbelegnummer = ?" &
                ", ARKrekreis = ?" &
                " WHERE ARKarechnungsnr = " & nRenr
        myCommand = New OleDbCommand(OleSql, gCnn)
        AddTextParameter(myCommand, nBeleg)
        AddTextParameter(myCommand, nKreis)
        If Not OleCommand(myCommand, "AR") Then Return False


        Update_AR_beleg = True
        Exit Function
Err_Renamed:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update_AR_beleg")
    End Function

    ''' <summary>
    ''' Inserts a new AR row and, when the options ask for FIBU booking and the invoice type is not
    ''' "I", creates the matching FIBU row. The loek normalisation, Replace_Az and the forced
    ''' ARKbuchkz all change the caller's object, because mAR is a reference type.
    ''' </summary>
    Public Function Insert_AR(ByVal mAR As AR) As Boolean
        On Error GoTo Err_Renamed

        Dim myCommand As OleDbCommand
        Dim OleSql As String

        '21-04-2021
        If mAR.ARKloek <> "*" Then
            ' Same rule as in Update_AR: the stored value is "*" or a single space.
            mAR.ARKloek = " "
        End If
        mAR = Replace_Az(mAR)

        'Neu 20.04.2021
        'das muss 0 sein weil es hier eine Fibu-Buchung wird, wenn 1 kommt die aR in FIBU nicht an.
        If Programmoptionen.PARFB1.x2 = "J" And mAR.ARKvertragsart = "1" Or
         Programmoptionen.PARFB1.x3 = "J" And mAR.ARKvertragsart <> "1" Then
            ' Without parentheses VB still groups And before Or, so this condition equals the
            ' parenthesised one in Update_AR. Type "I" keeps its own ARKbuchkz; every other type
            ' starts at "0", matching the FIBgebucht "0" given to the new FIBU row below.
            If mAR.ARKrechart <> "I" Then
                mAR.ARKbuchkz = "0"
            End If
        End If

        ' ARKaeda and ARKerda both get Now, and ARKaeuser and ARKeruser both get gWinUser, so the
        ' caller's values for these four are ignored. There are 24 placeholders, bound in the
        ' order of the calls below.
        OleSql = "INSERT INTO AR (ARKarechnungsnr, ARKvertragsnr, ARKadnr, ARKadnr2, ARKprojektnr, ARKbelegnummer, ARKvertragsart, ARKsteuertyp, ARKdatum, ARKnetto, ARKmwstproz, " &
              "ARKmwst, ARKbrutto, ARKfaelligtext, ARKfaellig, ARKbezahlt, ARKdatbezahlt, ARKoffen, ARKausbuchkz, ARKmahnsperre, ARKmahnstufe, ARKmahndatum, " &
              "ARKgfnummer, ARKgfnrpos, ARKstoreid, ARKstoreid2, ARKstatus, ARKrechart, ARKazok, ARKlzr, " &
              "ARKskonto, ARKrabatt, ARKktext, ARKftext, ARKbenutzerfuer, ARKleistungszeitraum, ARKbuchkz, ARKrekreis, ARKmandant, ARKvbkSF, " &
              "ARKeinbehalt, ARKeinbehaltproz, ARKbereich, ARKuser, ARKthz, ARKernr, ARKkzEM, ARKsplit, ARKpm, ARKloek, ARKaeda, ARKaeuser, ARKerda, ARKeruser) VALUES (" &
        gAZ & mAR.ARKarechnungsnr & gAZ & ", " & gAZ & mAR.ARKvertragsnr & gAZ & ", " & gAZ & mAR.ARKadnr & gAZ & ", " & gAZ & mAR.ARKadnr2 & gAZ & ", " & gAZ & mAR.ARKprojektnr & gAZ & ", " &
        "?, ?, ?, " & gAZ & mAR.ARKdatum & gAZ & ", " &
        gAZ & StrFld(mAR.ARKnetto) & gAZ & ", " & gAZ & StrFld(mAR.ARKmwstproz) & gAZ & ", " &
        gAZ & StrFld(mAR.ARKmwst) & gAZ & ", " & gAZ & StrFld(mAR.ARKbrutto) & gAZ & ", ?, " &
        gAZ & mAR.ARKfaellig & gAZ & ", " & gAZ & StrFld(mAR.ARKbezahlt) & gAZ & ", " & gAZ & mAR.ARKdatbezahlt & gAZ & ", " & gAZ & StrFld(mAR.ARKoffen) & gAZ & ", " &
          mAR.ARKausbuchkz & ", " & mAR.ARKmahnsperre & ", " &
          "?, " & gAZ & mAR.ARKmahndatum & gAZ & ", " &
          gAZ & mAR.ARKgfnummer & gAZ & ", " & gAZ & mAR.ARKgfnrpos & gAZ & ", " &
          gAZ & mAR.ARKstoreid & gAZ & ", " & gAZ & mAR.ARKstoreid2 & gAZ & ", " &
          "?, ?, " &
          "?, ?, " &
          gAZ & StrFld(mAR.ARKskonto) & gAZ & ", " & gAZ & StrFld(mAR.ARKrabatt) & gAZ & ", " &
          "?, ?, ?, ?, " &
          "?, ?, ?, ?, " &
          gAZ & StrFld(mAR.ARKeinbehalt) & gAZ & ", " & gAZ & StrFld(mAR.ARKeinbehaltproz) & gAZ & ", " &
          "?, ?, " & gAZ & mAR.ARKthz & gAZ & ", " & gAZ & mAR.ARKernr & gAZ & ", ?, ?, " & gAZ & mAR.ARKpm & gAZ & ", " &
          "?, " & gAZ & Now & gAZ & ", ?, " & gAZ & Now & gAZ & ", ?)"

        myCommand = New OleDbCommand(OleSql, gCnn)
        AddTextParameter(myCommand, mAR.ARKbelegnummer)
        AddTextParameter(myCommand, mAR.ARKvertragsart)
        AddTextParameter(myCommand, mAR.ARKsteuertyp)
        AddTextParameter(myCommand, mAR.ARKfaelligtext)
        AddTextParameter(myCommand, mAR.ARKmahnstufe)
        AddTextParameter(myCommand, mAR.ARKstatus)
        AddTextParameter(myCommand, mAR.ARKrechart)
        AddTextParameter(myCommand, mAR.ARKazok)
        AddTextParameter(myCommand, mAR.ARKlzr)
        AddTextParameter(myCommand, mAR.ARKktext)
        AddTextParameter(myCommand, mAR.ARKftext)
        AddTextParameter(myCommand, mAR.ARKbenutzerfuer)
        AddTextParameter(myCommand, mAR.ARKleistungszeitraum)
        AddTextParameter(myCommand, mAR.ARKbuchkz)
        AddTextParameter(myCommand, mAR.ARKrekreis)
        AddTextParameter(myCommand, mAR.ARKmandant)
        AddTextParameter(myCommand, mAR.ARKvbkSF)
        AddTextParameter(myCommand, mAR.ARKbereich)
        AddTextParameter(myCommand, mAR.ARKuser)
        AddTextParameter(myCommand, mAR.ARKkzEM)
        AddTextParameter(myCommand, mAR.ARKsplit)
        AddTextParameter(myCommand, mAR.ARKloek)
        ' The first gWinUser fills ARKaeuser and the second fills ARKeruser, matching the two last
        ' placeholders.
        AddTextParameter(myCommand, gWinUser)
        AddTextParameter(myCommand, gWinUser)
        ' A failed AR insert returns False before any FIBU row is created.
        If Not OleCommand(myCommand, "AR") Then Return False

        '-------Insert der FIBU, wenn vorhanden-------------------
        'Optionsfeld MITBUCHEN FIBU und Vertragsart = 1 (FB2) oder andere Verträge (FB1)
        If Programmoptionen.PARFB1.x2 = "J" And mAR.ARKvertragsart = "1" Or
                    Programmoptionen.PARFB1.x3 = "J" And mAR.ARKvertragsart <> "1" Then
            ' Same option test as above; invoices of type "I" get no FIBU entry.
            If mAR.ARKrechart <> "I" Then
                '20.04.2021 Neu damit die Rechnungen in der FiBu erzeugt werden
                Dim h_FIB As New FIBU
                With h_FIB
                    ' The FIBU id is requested separately from A_BO.GetNewRecordID; the AR row
                    ' uses the invoice number the caller supplied.
                    .FIBid = A_BO.GetNewRecordID("FIB")
                    .FIBkzEA = "A"
                    .FIBprojektnr = mAR.ARKprojektnr
                    .FIBvertragsnr = mAR.ARKvertragsnr
                    .FIBarechnungsnr = mAR.ARKarechnungsnr
                    ' FIBrechnungsnr and FIBposnr are zero for FIBU rows created from an AR
                    ' invoice.
                    .FIBrechnungsnr = 0
                    .FIBposnr = 0
                    .FIBadnr = mAR.ARKadnr
                    .FIBadnr2 = mAR.ARKadnr2
                    .FIBgebucht = "0"
                    .FIBsaldo = mAR.ARKbrutto
                End With
                ' The result of Insert_FIBU is not checked, so Insert_AR returns True once the AR
                ' insert has succeeded, unless this call raises an error.
                h_FIB.Insert_FIBU(h_FIB)
            End If
        End If

        Insert_AR = True
        Exit Function

Err_Renamed:

        ' DupKeyError inspects the error text to tell a key clash from other errors. Both branches
        ' return False. An error raised after the AR insert also lands here, so False does not
        ' always mean that no AR row was written.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert AR")
            Insert_AR = False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert AR")
            Insert_AR = False
        End If
    End Function

    ''' <summary>
    ''' Returns the AR row with the given invoice number, plus the short names of both addresses and
    ''' the project name and code, or Nothing when no row matches. LEFT JOINs keep the invoice even
    ''' when an address or project is missing; those columns then come back as DBNull and
    ''' CheckDBNull converts them.
    ''' </summary>
    Public Function Read_AR(ByVal nARKarechnungsnr As Long) As AR
        On Error GoTo Err_Renamed


        Dim myCommand As OleDbCommand
        Dim myReader As OleDbDataReader
        Dim OleSql As String
        Dim h_AR As New AR

        'Aktuelle Rechnungsdatum für Stornierung 26.08.2016

        OleSql = "SELECT ADRESSE.ADsube as AD1sube, ADRESSE2.ADsube as AD2sube, PROJEKT.PJname, PROJEKT.PJwcd, AR.* " &
            "FROM (((AR " &
            "LEFT JOIN ADRESSE on AR.ARKadnr = ADRESSE.ADadnr) " &
            "LEFT JOIN ADRESSE as ADRESSE2 on AR.ARKadnr2 = ADRESSE2.ADadnr) " &
            "LEFT JOIN PROJEKT on AR.ARKprojektnr = PROJEKT.PJprojektnr) " &
            "WHERE ARKarechnungsnr = " & nARKarechnungsnr

        myCommand = New OleDbCommand(OleSql, gCnn)
        myReader = myCommand.ExecuteReader()
        ' Read is called once, so only the first row returned is used; HasRows tells whether there
        ' was any row.
        myReader.Read()
        ' Wenn es welche gibt, dann können sie jetzt angezeigt werden.
        If myReader.HasRows Then
            ' Each column passes through CheckDBNull with the enum type expected by the target
            ' property, so NULLs do not reach the typed properties directly.
            h_AR.ARKarechnungsnr = CheckDBNull(myReader.Item("ARKarechnungsnr"), enumObjectType.TypeLong)
            h_AR.ARKvertragsnr = CheckDBNull(myReader.Item("ARKvertragsnr"), enumObjectType.TypeLong)
            h_AR.ARKadnr = CheckDBNull(myReader.Item("ARKadnr"), enumObjectType.TypeLong)
            h_AR.ARKadnr2 = CheckDBNull(myReader.Item("ARKadnr2"), enumObjectType.TypeLong)
            h_AR.ARKprojektnr = CheckDBNull(myReader.Item("ARKprojektnr"), enumObjectType.TypeLong)
            h_AR.ARKbelegnummer = CheckDBNull(myReader.Item("ARKbelegnummer"), enumObjectType.TypeString)
            h_AR.ARKvertragsart = CheckDBNull(myReader.Item("ARKvertragsart"), enumObjectType.TypeString)
            h_AR.ARKsteuertyp = CheckDBNull(myReader.Item("ARKsteuertyp"), enumObjectType.TypeString)
            h_AR.ARKdatum = CheckDBNull(myReader.Item("ARKdatum"), enumObjectType.TypeDate)
            h_AR.ARKnetto = CheckDBNull(myReader.Item("ARKnetto"), enumObjectType.TypeDecimal)
            h_AR.ARKmwstproz = CheckDBNull(myReader.Item("ARKmwstproz"), enumObjectType.TypeDecimal)
            h_AR.ARKmwst = CheckDBNull(myReader.Item("ARKmwst"), enumObjectType.TypeDecimal)
            h_AR.ARKbrutto = CheckDBNull(myReader.Item("ARKbrutto"), enumObjectType.TypeDecimal)
            h_AR.ARKfaelligtext = CheckDBNull(myReader.Item("ARKfaelligtext"), enumObjectType.TypeString)
            h_AR.ARKfaellig = CheckDBNull(myReader.Item("ARKfaellig"), enumObjectType.TypeDate)
            h_AR.ARKbezahlt = CheckDBNull(myReader.Item("ARKbezahlt"), enumObjectType.TypeDecimal)
            h_AR.ARKdatbezahlt = CheckDBNull(myReader.Item("ARKdatbezahlt"), enumObjectType.TypeDate)
            h_AR.ARKoffen = CheckDBNull(myReader.Item("ARKoffen"), enumObjectType.TypeDecimal)
            h_AR.ARKausbuchkz = CheckDBNull(myReader.Item("ARKausbuchkz"), enumObjectType.TypeLogic)
            h_AR.ARKmahnsperre = CheckDBNull(myReader.Item("ARKmahnsperre"), enumObjectType.TypeLogic)
            h_AR.ARKmahnstufe = CheckDBNull(myReader.Item("ARKmahnstufe"), enumObjectType.TypeString)
            h_AR.ARKmahndatum = CheckDBNull(myReader.Item("ARKmahndatum"), enumObjectType.TypeDate)
            h_AR.ARKgfnummer = CheckDBNull(myReader.Item("ARKgfnummer"), enumObjectType.TypeLong)
            h_AR.ARKgfnrpos = CheckDBNull(myReader.Item("ARKgfnrpos"), enumObjectType.TypeLong)
            h_AR.ARKstoreid = CheckDBNull(myReader.Item("ARKstoreid"), enumObjectType.TypeLong)
            h_AR.ARKstoreid2 = CheckDBNull(myReader.Item("ARKstoreid2"), enumObjectType.TypeLong)
            h_AR.ARKstatus = CheckDBNull(myReader.Item("ARKstatus"), enumObjectType.TypeString)
            h_AR.ARKrechart = CheckDBNull(myReader.Item("ARKrechart"), enumObjectType.TypeString)
            h_AR.ARKazok = CheckDBNull(myReader.Item("ARKazok"), enumObjectType.TypeString)
            h_AR.ARKlzr = CheckDBNull(myReader.Item("ARKlzr"), enumObjectType.TypeString)
            h_AR.ARKskonto = CheckDBNull(myReader.Item("ARKskonto"), enumObjectType.TypeDecimal)
            h_AR.ARKrabatt = CheckDBNull(myReader.Item("ARKrabatt"), enumObjectType.TypeDecimal)
            h_AR.ARKktext = CheckDBNull(myReader.Item("ARKktext"), enumObjectType.TypeString)
            h_AR.ARKftext = CheckDBNull(myReader.Item("ARKftext"), enumObjectType.TypeString)
            h_AR.ARKbenutzerfuer = CheckDBNull(myReader.Item("ARKbenutzerfuer"), enumObjectType.TypeString)
            h_AR.ARKleistungszeitraum = CheckDBNull(myReader.Item("ARKleistungszeitraum"), enumObjectType.TypeString)
            h_AR.ARKbuchkz = CheckDBNull(myReader.Item("ARKbuchkz"), enumObjectType.TypeString)
            h_AR.ARKrekreis = CheckDBNull(myReader.Item("ARKrekreis"), enumObjectType.TypeString)
            h_AR.ARKmandant = CheckDBNull(myReader.Item("ARKmandant"), enumObjectType.TypeString)
            h_AR.ARKvbkSF = CheckDBNull(myReader.Item("ARKvbkSF"), enumObjectType.TypeString)
            h_AR.ARKeinbehalt = CheckDBNull(myReader.Item("ARKeinbehalt"), enumObjectType.TypeDecimal)
            h_AR.ARKeinbehaltproz = CheckDBNull(myReader.Item("ARKeinbehaltproz"), enumObjectType.TypeDecimal)
            h_AR.ARKbereich = CheckDBNull(myReader.Item("ARKbereich"), enumObjectType.TypeString)
            h_AR.ARKuser = CheckDBNull(myReader.Item("ARKuser"), enumObjectType.TypeString)
            h_AR.ARKthz = CheckDBNull(myReader.Item("ARKthz"), enumObjectType.TypeLong)
            h_AR.ARKernr = CheckDBNull(myReader.Item("ARKernr"), enumObjectType.TypeLong)
            h_AR.ARKkzEM = CheckDBNull(myReader.Item("ARKkzEM"), enumObjectType.TypeString)
            h_AR.ARKsplit = CheckDBNull(myReader.Item("ARKsplit"), enumObjectType.TypeString)
            h_AR.ARKpm = CheckDBNull(myReader.Item("ARKpm"), enumObjectType.TypeLong)
            h_AR.ARKloek = CheckDBNull(myReader.Item("ARKloek"), enumObjectType.TypeString)
            h_AR.ARKaeda = CheckDBNull(myReader.Item("ARKaeda"), enumObjectType.TypeDate)
            h_AR.ARKaeuser = CheckDBNull(myReader.Item("ARKaeuser"), enumObjectType.TypeString)
            h_AR.ARKerda = CheckDBNull(myReader.Item("ARKerda"), enumObjectType.TypeDate)
            h_AR.ARKeruser = CheckDBNull(myReader.Item("ARKeruser"), enumObjectType.TypeString)
            ' ADRESSE is joined twice, so its ADsube columns are aliased AD1sube and AD2sube in
            ' the SELECT and read back under those aliases.
            h_AR._ADsube = CheckDBNull(myReader.Item("AD1sube"), enumObjectType.TypeString)
            h_AR._ADsube2 = CheckDBNull(myReader.Item("AD2sube"), enumObjectType.TypeString)
            h_AR._PJname = CheckDBNull(myReader.Item("PJname"), enumObjectType.TypeString)
            h_AR._PJwcd = CheckDBNull(myReader.Item("PJwcd"), enumObjectType.TypeString)
        Else
            ' Callers must test for Nothing; Update_AR relies on its error handler when the row is
            ' missing.
            h_AR = Nothing
        End If

        ' Closed only on the normal path, after every field has been copied.
        myReader.Close()

        Read_AR = h_AR
        Exit Function
Err_Renamed:
        ' The result is never set on this path, so the function returns Nothing after the message.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_AR")
    End Function

    ''' <summary>
    ''' Leaves every field at its type default: Nothing for strings and zero for numbers.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Turns a Nothing value into an empty string, so the text columns receive "" instead of NULL.
    ''' The "?" name is ignored by OLE DB, which binds by position.
    ''' </summary>
    Private Sub AddTextParameter(ByVal cmd As OleDbCommand, ByVal value As String)
        cmd.Parameters.AddWithValue("?", If(value, String.Empty))
    End Sub
    ''' <summary>
    ''' Replaces each double quote with an apostrophe (Chr(39)) in thirteen text fields, for example
    ''' Abschlag "A" becomes Abschlag 'A'. The other text fields, such as ARKbelegnummer, ARKbuchkz
    ''' or ARKazok, keep their quotes. The object is late-bound and changed in place, then returned.
    ''' </summary>
    Private Function Replace_Az(ByVal mAR As Object) As AR
        mAR.ARKvertragsart = Replace(mAR.ARKvertragsart, """", Chr(39))
        mAR.ARKsteuertyp = Replace(mAR.ARKsteuertyp, """", Chr(39))
        mAR.ARKmahnstufe = Replace(mAR.ARKmahnstufe, """", Chr(39))
        mAR.ARKstatus = Replace(mAR.ARKstatus, """", Chr(39))
        mAR.ARKrechart = Replace(mAR.ARKrechart, """", Chr(39))
        mAR.ARKlzr = Replace(mAR.ARKlzr, """", Chr(39))
        '21.04.2021
        mAR.ARKloek = Replace(mAR.ARKloek, """", Chr(39))
        mAR.ARKaeuser = Replace(mAR.ARKaeuser, """", Chr(39))
        mAR.ARKeruser = Replace(mAR.ARKeruser, """", Chr(39))

        mAR.ARKktext = Replace(mAR.ARKktext, """", Chr(39))
        mAR.ARKftext = Replace(mAR.ARKftext, """", Chr(39))
        mAR.ARKbenutzerfuer = Replace(mAR.ARKbenutzerfuer, """", Chr(39))
        mAR.ARKleistungszeitraum = Replace(mAR.ARKleistungszeitraum, """", Chr(39))
        Return mAR
    End Function

    ''' <summary>
    ''' Key of the row: every SELECT, UPDATE and DELETE in this class filters on it.
    ''' </summary>
    Public Property ARKarechnungsnr() As Long
        Get
            ARKarechnungsnr = Me.mARKarechnungsnr
        End Get
        Set(ByVal Value As Long)
            Me.mARKarechnungsnr = Value
        End Set
    End Property

    Public Property ARKvertragsnr() As Long
        Get
            ARKvertragsnr = Me.mARKvertragsnr
        End Get
        Set(ByVal Value As Long)
            Me.mARKvertragsnr = Value
        End Set
    End Property

    Public Property ARKadnr() As Long
        Get
            ARKadnr = Me.mARKadnr
        End Get
        Set(ByVal Value As Long)
            Me.mARKadnr = Value
        End Set
    End Property

    Public Property ARKadnr2() As Long
        Get
            ARKadnr2 = Me.mARKadnr2
        End Get
        Set(ByVal Value As Long)
            Me.mARKadnr2 = Value
        End Set
    End Property

    Public Property ARKprojektnr() As Long
        Get
            ARKprojektnr = Me.mARKprojektnr
        End Get
        Set(ByVal Value As Long)
            Me.mARKprojektnr = Value
        End Set
    End Property

    Public Property ARKbelegnummer() As String
        Get
            ARKbelegnummer = Me.mARKbelegnummer
        End Get
        Set(ByVal Value As String)
            Me.mARKbelegnummer = Value
        End Set
    End Property

    ''' <summary>
    ''' The value "1" selects option PARFB1.x2 for FIBU booking; every other value selects
    ''' PARFB1.x3.
    ''' </summary>
    Public Property ARKvertragsart() As String
        Get
            ARKvertragsart = Me.mARKvertragsart
        End Get
        Set(ByVal Value As String)
            Me.mARKvertragsart = Value
        End Set
    End Property

    Public Property ARKsteuertyp() As String
        Get
            ARKsteuertyp = Me.mARKsteuertyp
        End Get
        Set(ByVal Value As String)
            Me.mARKsteuertyp = Value
        End Set
    End Property

    Public Property ARKdatum() As Date
        Get
            ARKdatum = Me.mARKdatum
        End Get
        Set(ByVal Value As Date)
            Me.mARKdatum = Value
        End Set
    End Property

    Public Property ARKnetto() As Decimal
        Get
            ARKnetto = Me.mARKnetto
        End Get
        Set(ByVal Value As Decimal)
            Me.mARKnetto = Value
        End Set
    End Property

    Public Property ARKmwstproz() As Decimal
        Get
            ARKmwstproz = Me.mARKmwstproz
        End Get
        Set(ByVal Value As Decimal)
            Me.mARKmwstproz = Value
        End Set
    End Property

    Public Property ARKmwst() As Decimal
        Get
            ARKmwst = Me.mARKmwst
        End Get
        Set(ByVal Value As Decimal)
            Me.mARKmwst = Value
        End Set
    End Property

    ''' <summary>
    ''' Copied to FIBsaldo when Insert_AR or Update_AR synchronise FIBU.
    ''' </summary>
    Public Property ARKbrutto() As Decimal
        Get
            ARKbrutto = Me.mARKbrutto
        End Get
        Set(ByVal Value As Decimal)
            Me.mARKbrutto = Value
        End Set
    End Property

    Public Property ARKeinbehalt() As Decimal
        Get
            ARKeinbehalt = Me.mARKeinbehalt
        End Get
        Set(ByVal Value As Decimal)
            Me.mARKeinbehalt = Value
        End Set
    End Property

    Public Property ARKeinbehaltproz() As Decimal
        Get
            ARKeinbehaltproz = Me.mARKeinbehaltproz
        End Get
        Set(ByVal Value As Decimal)
            Me.mARKeinbehaltproz = Value
        End Set
    End Property

    Public Property ARKfaelligtext() As String
        Get
            ARKfaelligtext = Me.mARKfaelligtext
        End Get
        Set(ByVal Value As String)
            Me.mARKfaelligtext = Value
        End Set
    End Property

    Public Property ARKfaellig() As Date
        Get
            ARKfaellig = Me.mARKfaellig
        End Get
        Set(ByVal Value As Date)
            Me.mARKfaellig = Value
        End Set
    End Property

    Public Property ARKbezahlt() As Decimal
        Get
            ARKbezahlt = Me.mARKbezahlt
        End Get
        Set(ByVal Value As Decimal)
            Me.mARKbezahlt = Value
        End Set
    End Property

    Public Property ARKdatbezahlt() As Date
        Get
            ARKdatbezahlt = Me.mARKdatbezahlt
        End Get
        Set(ByVal Value As Date)
            Me.mARKdatbezahlt = Value
        End Set
    End Property

    Public Property ARKoffen() As Decimal
        Get
            ARKoffen = Me.mARKoffen
        End Get
        Set(ByVal Value As Decimal)
            Me.mARKoffen = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by a Boolean: setting 0 gives False and any other number gives True; reading True
    ''' gives -1 and False gives 0. The SQL builders concatenate that Integer.
    ''' </summary>
    Public Property ARKausbuchkz() As Integer
        Get
            ARKausbuchkz = Me.mARKausbuchkz
        End Get
        Set(ByVal Value As Integer)
            Me.mARKausbuchkz = Value
        End Set
    End Property

    ''' <summary>
    ''' Same conversion as ARKausbuchkz: 5 is stored as True and read back as -1.
    ''' </summary>
    Public Property ARKmahnsperre() As Integer
        Get
            ARKmahnsperre = Me.mARKmahnsperre
        End Get
        Set(ByVal Value As Integer)
            Me.mARKmahnsperre = Value
        End Set
    End Property

    Public Property ARKmahnstufe() As String
        Get
            ARKmahnstufe = Me.mARKmahnstufe
        End Get
        Set(ByVal Value As String)
            Me.mARKmahnstufe = Value
        End Set
    End Property

    Public Property ARKmahndatum() As Date
        Get
            ARKmahndatum = Me.mARKmahndatum
        End Get
        Set(ByVal Value As Date)
            Me.mARKmahndatum = Value
        End Set
    End Property

    Public Property ARKgfnummer() As Long
        Get
            ARKgfnummer = Me.mARKgfnummer
        End Get
        Set(ByVal Value As Long)
            Me.mARKgfnummer = Value
        End Set
    End Property

    Public Property ARKgfnrpos() As Long
        Get
            ARKgfnrpos = Me.mARKgfnrpos
        End Get
        Set(ByVal Value As Long)
            Me.mARKgfnrpos = Value
        End Set
    End Property

    Public Property ARKstoreid() As Long
        Get
            ARKstoreid = Me.mARKstoreid
        End Get
        Set(ByVal Value As Long)
            Me.mARKstoreid = Value
        End Set
    End Property

    Public Property ARKstoreid2() As Long
        Get
            ARKstoreid2 = Me.mARKstoreid2
        End Get
        Set(ByVal Value As Long)
            Me.mARKstoreid2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Update_AR deletes the matching FIBU row when this is "4"; other values update it.
    ''' </summary>
    Public Property ARKstatus() As String
        Get
            ARKstatus = Me.mARKstatus
        End Get
        Set(ByVal Value As String)
            Me.mARKstatus = Value
        End Set
    End Property

    ''' <summary>
    ''' The value "I" keeps Insert_AR from forcing ARKbuchkz to "0" and from creating a FIBU row.
    ''' </summary>
    Public Property ARKrechart() As String
        Get
            ARKrechart = Me.mARKrechart
        End Get
        Set(ByVal Value As String)
            Me.mARKrechart = Value
        End Set
    End Property

    Public Property ARKazok() As String
        Get
            ARKazok = Me.mARKazok
        End Get
        Set(ByVal Value As String)
            Me.mARKazok = Value
        End Set
    End Property

    Public Property ARKlzr() As String
        Get
            ARKlzr = Me.mARKlzr
        End Get
        Set(ByVal Value As String)
            Me.mARKlzr = Value
        End Set
    End Property

    Public Property ARKskonto() As Decimal
        Get
            ARKskonto = Me.mARKskonto
        End Get
        Set(ByVal Value As Decimal)
            Me.mARKskonto = Value
        End Set
    End Property

    Public Property ARKrabatt() As Decimal
        Get
            ARKrabatt = Me.mARKrabatt
        End Get
        Set(ByVal Value As Decimal)
            Me.mARKrabatt = Value
        End Set
    End Property

    Public Property ARKktext() As String
        Get
            ARKktext = Me.mARKktext
        End Get
        Set(ByVal Value As String)
            Me.mARKktext = Value
        End Set
    End Property

    Public Property ARKftext() As String
        Get
            ARKftext = Me.mARKftext
        End Get
        Set(ByVal Value As String)
            Me.mARKftext = Value
        End Set
    End Property

    Public Property ARKbenutzerfuer() As String
        Get
            ARKbenutzerfuer = Me.mARKbenutzerfuer
        End Get
        Set(ByVal Value As String)
            Me.mARKbenutzerfuer = Value
        End Set
    End Property

    Public Property ARKleistungszeitraum() As String
        Get
            ARKleistungszeitraum = Me.mARKleistungszeitraum
        End Get
        Set(ByVal Value As String)
            Me.mARKleistungszeitraum = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert_AR may overwrite it with "0", and Update_AR_FB copies it to FIBgebucht, where "9"
    ''' triggers the manual-booking stamp.
    ''' </summary>
    Public Property ARKbuchkz() As String
        Get
            ARKbuchkz = Me.mARKbuchkz
        End Get
        Set(ByVal Value As String)
            Me.mARKbuchkz = Value
        End Set
    End Property

    Public Property ARKrekreis() As String
        Get
            ARKrekreis = Me.mARKrekreis
        End Get
        Set(ByVal Value As String)
            Me.mARKrekreis = Value
        End Set
    End Property

    Public Property ARKmandant() As String
        Get
            ARKmandant = Me.mARKmandant
        End Get
        Set(ByVal Value As String)
            Me.mARKmandant = Value
        End Set
    End Property

    Public Property ARKvbkSF() As String
        Get
            ARKvbkSF = Me.mARKvbkSF
        End Get
        Set(ByVal Value As String)
            Me.mARKvbkSF = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert_AR and Update_AR reduce it to "*" or a single space before writing.
    ''' </summary>
    Public Property ARKloek() As String
        Get
            ARKloek = Me.mARKloek
        End Get
        Set(ByVal Value As String)
            Me.mARKloek = Value
        End Set
    End Property

    ''' <summary>
    ''' Must keep the value loaded by Read_AR until Update_AR runs; Update_AR then stores Now
    ''' regardless.
    ''' </summary>
    Public Property ARKaeda() As Date
        Get
            ARKaeda = Me.mARKaeda
        End Get
        Set(ByVal Value As Date)
            Me.mARKaeda = Value
        End Set
    End Property

    Public Property ARKaeuser() As String
        Get
            ARKaeuser = Me.mARKaeuser
        End Get
        Set(ByVal Value As String)
            Me.mARKaeuser = Value
        End Set
    End Property

    ''' <summary>
    ''' Written back unchanged by Update_AR, but ignored by Insert_AR, which stores Now.
    ''' </summary>
    Public Property ARKerda() As Date
        Get
            ARKerda = Me.mARKerda
        End Get
        Set(ByVal Value As Date)
            Me.mARKerda = Value
        End Set
    End Property

    Public Property ARKeruser() As String
        Get
            ARKeruser = Me.mARKeruser
        End Get
        Set(ByVal Value As String)
            Me.mARKeruser = Value
        End Set
    End Property
    Public Property ARKuser() As String
        Get
            ARKuser = Me.mARKuser
        End Get
        Set(ByVal Value As String)
            Me.mARKuser = Value
        End Set
    End Property
    Public Property ARKbereich() As String
        Get
            ARKbereich = Me.mARKbereich
        End Get
        Set(value As String)
            Me.mARKbereich = value
        End Set
    End Property
    Public Property ARKthz() As Long
        Get
            ARKthz = Me.mARKthz
        End Get
        Set(value As Long)
            Me.mARKthz = value
        End Set
    End Property
    ''' <summary>
    ''' Written on its own by Update_AR_ARKernr, and also by Update_AR and Insert_AR.
    ''' </summary>
    Public Property ARKernr() As Long
        Get
            ARKernr = Me.mARKernr
        End Get
        Set(value As Long)
            Me.mARKernr = value
        End Set
    End Property
    ''' <summary>
    ''' Filled by Read_AR from the AD1sube alias; not part of any write.
    ''' </summary>
    Public Property _ADsube() As String
        Get
            _ADsube = Me.m_ADsube
        End Get
        Set(ByVal Value As String)
            Me.m_ADsube = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled by Read_AR from the AD2sube alias of the second address join.
    ''' </summary>
    Public Property _ADsube2() As String
        Get
            _ADsube2 = Me.m_ADsube2
        End Get
        Set(ByVal Value As String)
            Me.m_ADsube2 = Value
        End Set
    End Property
    Public Property _PJname() As String
        Get
            _PJname = Me.m_PJname
        End Get
        Set(ByVal Value As String)
            Me.m_PJname = Value
        End Set
    End Property
    Public Property _PJkurzzeichen() As String
        Get
            _PJkurzzeichen = Me.m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            Me.m_PJkurzzeichen = Value
        End Set
    End Property
    Public Property _PJbereich() As String
        Get
            _PJbereich = Me.m_PJbereich
        End Get
        Set(ByVal Value As String)
            Me.m_PJbereich = Value
        End Set
    End Property
    Public Property _PJland() As String
        Get
            _PJland = Me.m_PJland
        End Get
        Set(ByVal Value As String)
            Me.m_PJland = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled by Read_AR from the PROJEKT join; not written back.
    ''' </summary>
    Public Property _PJwcd() As String
        Get
            _PJwcd = Me.m_PJwcd
        End Get
        Set(ByVal Value As String)
            Me.m_PJwcd = Value
        End Set
    End Property
    Public Property _PJsachb() As String
        Get
            _PJsachb = Me.m_PJsachb
        End Get
        Set(ByVal Value As String)
            Me.m_PJsachb = Value
        End Set
    End Property
    Public Property _PJmandant() As String
        Get
            _PJmandant = Me.m_PJmandant
        End Get
        Set(ByVal Value As String)
            Me.m_PJmandant = Value
        End Set
    End Property
    Public Property _Docs() As Long
        Get
            _Docs = Me.m_Docs
        End Get
        Set(ByVal Value As Long)
            Me.m_Docs = Value
        End Set
    End Property
    Public Property _KVKtops() As String
        Get
            _KVKtops = Me.m_KVKtops
        End Get
        Set(ByVal Value As String)
            Me.m_KVKtops = Value
        End Set
    End Property
    Public Property ARKkzEM() As String
        Get
            ARKkzEM = Me.mARKkzEM
        End Get
        Set(value As String)
            Me.mARKkzEM = value
        End Set
    End Property
    Public Property ARKsplit() As String
        Get
            ARKsplit = Me.mARKsplit
        End Get
        Set(value As String)
            Me.mARKsplit = value
        End Set
    End Property
    ''' <summary>
    ''' Concatenated between gAZ by Insert_AR and Update_AR rather than bound as a parameter.
    ''' </summary>
    Public Property ARKpm() As Integer
        Get
            ARKpm = Me.mARKpm
        End Get
        Set(value As Integer)
            Me.mARKpm = value
        End Set
    End Property


End Class
