' Keeps records in a Pelvetor database in step with Outlook appointments and tasks, using each
' item's BillingInformation as a pipe-separated tag. A new appointment tagged "switch|address|0"
' creates a case, links it to the address, lets the user edit it in a dialog, and rewrites the tag
' to "switch|case". Later changes and deletions of appointments with that two-field tag update or
' remove the stored case, and tasks tagged the same way update or remove a follow-up record. Each
' handler parses the tag, calls SwitchPelvetorDB with the first field, works on the record, and
' ends at a label that calls ClosePelvetorDB and logs "Ende". Option Strict Off is needed because
' each Item arrives as Object and its Outlook properties are reached by late binding.
Option Strict Off
Option Explicit On

Imports Extensibility
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Resources
Imports System.Globalization
Imports Microsoft.Office.Interop.Outlook
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.Data.SqlClient

Partial Public Class Connect

    Implements Extensibility.IDTExtensibility2

    ''' <summary>
    ''' Runs for each item added to the calendar folder but acts only on a three-field tag whose
    ''' last field is 0. For example, "3|1234|0" gives switch 3 and address 1234 and files a new
    ''' case. A two-field tag such as "3|5678" is left to the change and delete handlers.
    ''' </summary>
    Private Sub CalItems_ItemAdd(ByVal Item As Object) Handles CalItems.ItemAdd
        Trace.WriteLine("CalItems_ItemAdd")
        If ERRflag Then Exit Sub

        Dim arrData() As String
        Dim lngGFALLrecord As Long
        Dim lngOLid As Long
        Dim lngSWITCHID As Long
        Dim lngGFnummer As Long

        Try
            ' If reading or splitting the tag throws, the error is only traced and arrData stays
            ' Nothing, which the check below turns into a silent exit.
            arrData = Item.BillingInformation.Split("|")
        Catch ex As System.Exception
            Trace.WriteLine(ex.ToString)
        End Try

        If Not arrData Is Nothing Then
            ' Any field count other than three is ignored here, so items already carrying a
            ' "switch|case" tag pass through without database work.
            If arrData.Length = 3 Then
                ' The fields are switch id, address number and case record, in that order. These
                ' conversions sit outside any Try, so a non-numeric field raises out of the
                ' handler before the database is switched.
                lngSWITCHID = CLng(arrData(0))
                lngOLid = CLng(arrData(1))
                lngGFALLrecord = CLng(arrData(2))

                If lngGFALLrecord = 0 Then 'new appointment was selected
                    '================================================================================
                    PrintLog("-------", "--------------------------------------------------------")
                    PrintLog("Termin ", Now.ToShortTimeString & " | " & Now.ToShortDateString)
                    PrintLog("Termin", "Pelvetor: " & Item.BillingInformation & " - neu")
                    Try

                        Try
                            ' A False result and an exception both jump to ExitHere, so no case is
                            ' created and ClosePelvetorDB still runs after the failed switch.
                            If SwitchPelvetorDB(lngSWITCHID) = False Then PrintLog("Termin", "-- Exit: DB-Switch failed") : GoTo ExitHere
                        Catch ex As System.Exception
                            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: DB connect ...")
                            PrintLog("Termin", "* Except on DB-Switch - " & ex.ToString)
                            GoTo ExitHere
                        End Try

                        '-- Preset Geschäftsfall
                        lngGFnummer = CALTEZO.A_BO.GetNewRecordID("GF")
                        ' The case number is reserved before the record is filled so that every
                        ' later failure path can hand it to Geschäftsfall_löschen. The presets
                        ' file a plain "Termin" case with project, category, class and defect id
                        ' all zero.
                        Dim mGFALL As New CALTEZO.GFALL
                        Try
                            mGFALL.GFgfnummer = lngGFnummer
                            mGFALL.GFgfvorlagenr = -4
                            mGFALL.GFvbez = "Termin"
                            ' The subject is cut to 100 characters first and then left-trimmed, so
                            ' "  Meeting" is stored as "Meeting" and the title can end up shorter
                            ' than 100.
                            mGFALL.GFbezeichnung = LTrim(Left(Item.Subject, 100))
                            mGFALL.GFbemerkung = Extract_Bodytext(Item)
                            mGFALL.GFprojektnr = 0
                            mGFALL.GFkategorie = "0"
                            mGFALL.GFklasse = "0"
                            mGFALL.GFmangelId = 0
                            ' The appointment's start becomes the case date; the dialog below may
                            ' replace it.
                            mGFALL.GFdatum = Item.Start
                            mGFALL.GFsortierung = "0"
                            mGFALL.GFfiletype = ""

                            If mGFALL.Insert_GFALL(mGFALL) = False Then
                                PrintLog("Termin", "* Error bei Insert_GFALL")
                                GoTo ExitHere
                            Else
                                PrintLog("Termin", "GFall " & mGFALL.GFgfnummer & " | " & mGFALL.GFbezeichnung)
                            End If
                        Catch ex As System.Exception
                            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: write GFALL ...")
                            PrintLog("Termin", "* Except on Writing GFALL - " & ex.ToString)
                            ' Once the number is reserved, an exception while filling or inserting
                            ' removes the case again with the second argument 0, the same call
                            ' used for every rollback in this file.
                            CALTEZO.A_BO.Geschäftsfall_löschen(lngGFnummer, 0)
                            GoTo ExitHere
                        End Try

                        Try
                            '-- Verknüpfung GF_VTL
                            Dim mGFALL_VTL As New CALTEZO.GFALL_VTL
                            mGFALL_VTL.GFVgfnummer = lngGFnummer
                            mGFALL_VTL.GFVadnr = lngOLid 'INFO: aktuell wird AdrNr als Überträger (ENTRYiD) des Outlook-Kontakts benutzt - siehe auch GFALL4 / T_REX
                            ' An address number of 0 means no link row is written and the case
                            ' stands alone. A link insert that returns False or throws deletes the
                            ' case again before leaving.
                            If mGFALL_VTL.GFVadnr <> 0 Then
                                mGFALL_VTL.GFVsort = CALTEZO.ADRESSE.GetF_ADsube(mGFALL_VTL.GFVadnr, True)
                                mGFALL_VTL.GFVzuskennz = "P" '---- Primärzuordnung
                                mGFALL_VTL.GFVkopie = 0

                                If mGFALL_VTL.Insert_GFALL_VTL_nocheck(mGFALL_VTL) = False Then
                                    PrintLog("Termin", "* Error bei Insert_GFALL_VTL")
                                    CALTEZO.A_BO.Geschäftsfall_löschen(lngGFnummer, 0)
                                    GoTo ExitHere
                                End If
                            End If
                        Catch ex As System.Exception
                            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: write GFALL_VTL ...")
                            PrintLog("Termin", "* Except on Writing GFALL_VTL - " & ex.ToString)
                            CALTEZO.A_BO.Geschäftsfall_löschen(lngGFnummer, 0)
                            GoTo ExitHere
                        End Try

                        Try
                            '-- Dialog starten
                            Dim mGF_NEW As New ValneRex.GFALL_DTL_show(Outlook.OlObjectClass.olAppointment, mGFALL.GFgfnummer, mGFALL.GFbezeichnung, mGFALL.GFbemerkung, mGFALL.GFdatum, mGFALL.GFprojektnr, mGFALL.GFkategorie)
                            If GCON.syKonstanten.gCmdRC = "exit" Then
                                mGF_NEW = Nothing
                            Else
                                '-- Geschäftsfall aktualisieren
                                mGFALL = mGFALL.Read_GFALL(lngGFnummer)
                                '*--- aktualisieren Werte
                                mGFALL.GFbezeichnung = mGF_NEW.GFXbezeichnung
                                mGFALL.GFbemerkung = mGF_NEW.GFXbemerkung
                                mGFALL.GFdatum = mGF_NEW.GFXdatum
                                mGFALL.GFsortierung = "0"
                                mGFALL.GFprojektnr = mGF_NEW.GFXprojektnr
                                mGFALL.GFkategorie = mGF_NEW.GFXkategorie
                                mGFALL.GFklasse = mGF_NEW.GFXklasse
                                mGFALL.GFmangelId = mGF_NEW.GFXmangelid
                                mGFALL.GFvertraulich = mGF_NEW.GFXvertraulich
                                mGFALL.Update_GFALL(mGFALL)
                                mGF_NEW = Nothing
                            End If

                        Catch ex As System.Exception
                            ' A failure here is only shown and logged. The case keeps its preset
                            ' values, and the code still goes on to tag and save the appointment.
                            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: Update GFALL ...")
                            PrintLog("Termin", "* Except on Update GFALL - " & ex.ToString)
                        End Try

                        '-- type lngGFnummer in BillingInformation
                        Item.Subject = Item.Subject & " "
                        ' The tag drops the address field and puts the case number where the 0
                        ' was. For example, "3|1234|0" becomes "3|5678", the two-field form that
                        ' ItemChg and Deleteditems_ItemAdd parse and that this handler no longer
                        ' matches.
                        Item.BillingInformation = CStr(lngSWITCHID) & "|" & CStr(lngGFnummer)
                        ' Save persists the new tag on the Outlook item. If it fails, the case is
                        ' deleted again below, and the appointment keeps its three-field "new" tag.
                        Item.Save()

                        mGFALL = Nothing
                    Catch ex As System.Exception
                        ' Catches failures outside the inner Try blocks, such as writing the tag
                        ' or Save. lngGFnummer starts at 0, so deletion is skipped if no number
                        ' was reserved yet, and a failed delete is only logged.
                        PrintLog("Termin", "Pelvetor: FAILED - " & ex.ToString)
                        Try
                            If lngGFnummer <> 0 Then CALTEZO.A_BO.Geschäftsfall_löschen(lngGFnummer, 0)
                        Catch ex2 As System.Exception
                            PrintLog("Termin", "* Except on Deleting GFALL - " & ex2.ToString)
                        End Try
                    End Try

ExitHere:
                    ' Every path past the log header arrives here, whether the switch failed, a
                    ' step failed or the case was filed, so each switch attempt is paired with a
                    ' close.
                    ClosePelvetorDB("Termin")
                    PrintLog("Termin", "Ende")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handles changed appointments tagged "switch|case". It copies subject, body and start into
    ''' the stored case. Items with another number of fields, or with case 0, are ignored; an
    ''' appointment filed with the button ("*firm|case") fails at CLng and keeps its case as filed.
    ''' </summary>
    Private Sub CalItems_ItemChg(ByVal Item As Object) Handles CalItems.ItemChange
        Trace.WriteLine("CalItems_ItemChg")

        Dim arrData() As String
        Dim lngGFALLrecord As Long
        Dim lngOLid As Long
        Dim lngSWITCHID As Long

        Try
            arrData = Item.BillingInformation.Split("|")
        Catch ex As System.Exception
            Trace.WriteLine(ex.ToString)
        End Try

        If Not arrData Is Nothing Then
            ' Only two-field tags are handled. A three-field "new" tag, or any other count, leaves
            ' without logging or switching.
            If arrData.Length = 2 Then
                Try
                    lngSWITCHID = CLng(arrData(0))
                    lngGFALLrecord = CLng(arrData(1))
                Catch ex As System.Exception
                    Trace.WriteLine(ex.ToString)
                    GoTo exit_here
                End Try

                ' Jumping to exit_here skips ClosePelvetorDB, which is right because no database
                ' switch has happened yet.
                If lngGFALLrecord = 0 Then GoTo exit_here
                'gfall_id = lngGFALLrecord => then do a read on this gfall_id

                '================================================================================
                PrintLog("-------", "--------------------------------------------------------")
                PrintLog("Termin ", Now.ToShortTimeString & " | " & Now.ToShortDateString)
                PrintLog("Termin ", "Pelvetor: " & Item.BillingInformation & " - ändern")
                Try

                    Try
                        ' Same pattern as in the add handler: a False switch or an exception goes
                        ' to ExitHere, where the database is closed and nothing is written.
                        If SwitchPelvetorDB(lngSWITCHID) = False Then PrintLog("Termin", "-- Exit: DB-Switch failed") : GoTo ExitHere
                    Catch ex As System.Exception
                        MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: DB connect ...")
                        PrintLog("Termin", "* Except on DB-Switch - " & ex.ToString)
                        GoTo ExitHere
                    End Try

                    Try
                        Trace.WriteLine("GFALL-Update: " & lngGFALLrecord)
                        Dim AFALL As New CALTEZO.GFALL
                        ' If the read gives Nothing, no field is written, but control still
                        ' reaches ExitHere and closes the database.
                        AFALL = AFALL.Read_GFALL(lngGFALLrecord)
                        If Not AFALL Is Nothing Then
                            ' The title uses the same 100-character cut and left trim as when the
                            ' case was created. Only title, body and date are copied; project,
                            ' category and class set in the dialog stay as stored.
                            AFALL.GFbezeichnung = LTrim(Left(Item.Subject, 100))
                            AFALL.GFbemerkung = Extract_Bodytext(Item)
                            AFALL.GFdatum = Item.start

                            ' A False result skips only the success log line; both outcomes end at
                            ' ExitHere.
                            If AFALL.Update_GFALL(AFALL) = False Then
                                PrintLog("Termin", "* Error bei Insert_GFALL")
                                GoTo ExitHere
                            End If
                            PrintLog("Termin", "GFall " & AFALL.GFgfnummer & " | " & AFALL.GFbezeichnung)
                        End If
                    Catch ex As System.Exception
                        MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: write GFALL ...")
                        PrintLog("Termin", "* Except on Writing GFALL - " & ex.ToString)
                        GoTo ExitHere
                    End Try

                Catch ex As System.Exception
                    ' Reached only by exceptions outside the inner Try blocks. The exception text
                    ' is not logged, and control still falls through to ExitHere.
                    PrintLog("Termin", "Pelvetor: FAILED")
                End Try

ExitHere:
                ClosePelvetorDB("Termin")
                PrintLog("Termin", "Ende")
            End If
        End If
' Target for tags that fail conversion or name record 0. It sits after ClosePelvetorDB, so those
' paths neither switch nor close the database.
exit_here:
    End Sub

    ''' <summary>
    ''' Handles changed tasks tagged "switch|record", where the second field names a follow-up
    ''' record rather than a case. The record is overwritten with the task's start date, completion
    ''' flag, EntryID, subject and body.
    ''' </summary>
    Private Sub TaskItems_ItemChange(ByVal Item As Object) Handles TaskItems.ItemChange
        Trace.WriteLine("TaskItems_ItemChg")
        If ERRflag Then Exit Sub

        Dim arrData() As String
        Dim lngGFALLrecord As Long
        Dim lngOLid As Long
        Dim lngSWITCHID As Long

        Try
            arrData = Item.BillingInformation.Split("|")
        Catch ex As System.Exception
            Trace.WriteLine(ex.ToString)
        End Try

        If Not arrData Is Nothing Then
            If arrData.Length = 2 Then
                ' Unlike in the appointment change handler, these conversions are not wrapped, so
                ' a non-numeric field raises out of the handler before any switch.
                lngSWITCHID = CLng(arrData(0))
                lngGFALLrecord = CLng(arrData(1))

                ' Jumping to exit_here skips ClosePelvetorDB, which is right because no database
                ' switch has happened yet.
                If lngGFALLrecord = 0 Then GoTo exit_here

                '================================================================================
                PrintLog("-------", "--------------------------------------------------------")
                PrintLog("Aufgabe", Now.ToShortTimeString & " | " & Now.ToShortDateString)
                PrintLog("Aufgabe", "Pelvetor: " & Item.BillingInformation & " - ändern")
                Try

                    Try
                        If SwitchPelvetorDB(lngSWITCHID) = False Then PrintLog("Aufgabe", "-- Exit: DB-Switch failed") : GoTo ExitHere
                    Catch ex As System.Exception
                        MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: DB connect ...")
                        PrintLog("Aufgabe", "* Except on DB-Switch - " & ex.ToString)
                        GoTo ExitHere
                    End Try

                    Try
                        Dim AFALL As New CALTEZO.WIEDERVORLAGE
                        AFALL = AFALL.Read_WIEDERVORLAGE(lngGFALLrecord)
                        ' If the read gives Nothing, nothing is written, and the database is still
                        ' closed at ExitHere.
                        If Not AFALL Is Nothing Then
                            AFALL.TMNsynch = "*"
                            AFALL.TMNdatum = Item.Startdate
                            AFALL.TMNerledigt = Item.Complete
                            ' Storing the task's EntryID keeps the record tied to this Outlook
                            ' item each time the task changes.
                            AFALL.TMNentryid = Item.EntryID
                            AFALL.TMNsubject = Item.Subject
                            ' Subject and body are stored as they are, without the 100-character
                            ' cut applied to appointment titles.
                            AFALL.TMNtext = Item.Body
                            Trace.WriteLine("EntryId=" & Item.EntryID)
                            Trace.WriteLine("Subject=" & Item.Subject)
                            Trace.WriteLine("Body=" & Item.Body)

                            ' A False result and success both end at ExitHere; the GoTo only skips
                            ' the rest of this Try block.
                            If AFALL.Update_WIEDERVORLAGE_OL(AFALL) = False Then
                                PrintLog("Aufgabe", "* Error bei Update_Wiedervorlage")
                                GoTo ExitHere
                            End If
                        End If
                    Catch ex As System.Exception
                        MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: write WIEDERVORLAGE...")
                        PrintLog("Aufgabe", "* Except on Writing WIEDERVORLAGE- " & ex.ToString)
                        GoTo ExitHere
                    End Try

                Catch ex As System.Exception
                    ' Only reached by exceptions outside the inner Try blocks. Control then falls
                    ' through to ExitHere, so the close still runs.
                    PrintLog("Aufgabe", "Pelvetor: FAILED")
                End Try

ExitHere:
                ClosePelvetorDB("Aufgabe")
                PrintLog("Aufgabe", "Ende")
            End If
        End If
exit_here:
    End Sub


    ''' <summary>
    ''' Handles items moved to Deleted Items. Tagged appointments delete their case, and tagged
    ''' tasks delete their follow-up record. Other item classes and untagged items are ignored;
    ''' an appointment filed with the button ("*firm|case") fails at CLng and its case stays.
    ''' </summary>
    Private Sub Deleteditems_ItemAdd(ByVal Item As Object) Handles DeletedItems.ItemAdd
        Trace.WriteLine("DeletedItems_ItemAdd")

        If ERRflag Then Exit Sub

        '*---------------- Calendar-Item -------------------------

        If Item.class = Outlook.OlObjectClass.olAppointment Then
            Trace.WriteLine("DeletedItems_ItemAdd_Calendar")
            Trace.WriteLine(Item.Subject)
            Trace.WriteLine(Item.Billinginformation)
            Dim arrData() As String
            Dim lngGFALLrecord As Long
            Dim lngOLid As Long
            Dim lngSWITCHID As Long

            Try
                arrData = Item.BillingInformation.Split("|")
            Catch ex As System.Exception
                Trace.WriteLine(ex.ToString)
            End Try

            If Not arrData Is Nothing Then
                ' Same parsing as ItemChg: a conversion failure or record 0 goes to exit_here
                ' before any database switch.
                If arrData.Length = 2 Then
                    Try
                        lngSWITCHID = CLng(arrData(0))
                        lngGFALLrecord = CLng(arrData(1))
                    Catch ex As System.Exception
                        Trace.WriteLine(ex.ToString)
                        GoTo exit_here
                    End Try

                    If lngGFALLrecord = 0 Then GoTo exit_here

                    '================================================================================
                    PrintLog("-------", "--------------------------------------------------------")
                    PrintLog("Termin ", Now.ToShortTimeString & " | " & Now.ToShortDateString)
                    PrintLog("Termin ", "Pelvetor: " & Item.BillingInformation & " - löschen")

                    Try
                        If SwitchPelvetorDB(lngSWITCHID) = False Then PrintLog("Termin", "-- Exit: DB-Switch failed") : GoTo ExitHere
                    Catch ex As System.Exception
                        MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: DB connect ...")
                        PrintLog("Termin", "* Except on DB-Switch - " & ex.ToString)
                        GoTo ExitHere
                    End Try


                    '  OutlookId aus Pelvetor löschen
                    Try
                        ' The whole case is removed by number. A failure is shown and logged, and
                        ' the database is still closed below.
                        CALTEZO.A_BO.Geschäftsfall_löschen(lngGFALLrecord, 0)
                    Catch ex As System.Exception
                        MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: delete GFALL ...")
                        PrintLog("Termin", "* Except on Deleting GFALL - " & ex.ToString)
                    End Try
' Labels are scoped to the whole procedure in Visual Basic, so the task branch needs its own
' ExitHereTask instead of reusing this name.
ExitHere:
                    ClosePelvetorDB("Termin")
                    PrintLog("Termin", "Ende")
                End If
            End If


            '*---------------- Task-Item -------------------------

        ElseIf Item.class = Outlook.OlObjectClass.olTask Then
            Trace.WriteLine("DeletedItems_ItemAdd_Taskitem")
            Dim arrData() As String
            Dim lngGFALLrecord As Long
            Dim lngOLid As Long
            Dim lngSWITCHID As Long

            Try
                arrData = Item.BillingInformation.Split("|")
            Catch ex As System.Exception
                Trace.WriteLine(ex.ToString)
            End Try

            If Not arrData Is Nothing Then
                If arrData.Length = 2 Then
                    ' These conversions are not wrapped, so a non-numeric field in a task tag
                    ' raises out of the handler before any switch.
                    lngSWITCHID = CLng(arrData(0))
                    lngGFALLrecord = CLng(arrData(1))

                    If lngGFALLrecord = 0 Then GoTo exit_here
                    '================================================================================
                    PrintLog("-------", "--------------------------------------------------------")
                    PrintLog("Aufgabe", Now.ToShortTimeString & " | " & Now.ToShortDateString)
                    PrintLog("Aufgabe", "Pelvetor: " & Item.BillingInformation & " - löschen")
                    Try
                        Try
                            If SwitchPelvetorDB(lngSWITCHID) = False Then PrintLog("Aufgabe", "-- Exit: DB-Switch failed") : GoTo ExitHereTask
                        Catch ex As System.Exception
                            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: DB connect ...")
                            PrintLog("Aufgabe", "* Except on DB-Switch - " & ex.ToString)
                            GoTo ExitHereTask
                        End Try


                        '  OutlookId aus Pelvetor löschen
                        Try
                            Dim AFALL As New CALTEZO.WIEDERVORLAGE
                            ' The record is read first and the read object is passed to
                            ' Delete_WIEDERVORLAGE_OL. A read that gives Nothing deletes nothing
                            ' but still reaches ExitHereTask.
                            AFALL = AFALL.Read_WIEDERVORLAGE(lngGFALLrecord)
                            If Not AFALL Is Nothing Then
                                If AFALL.Delete_WIEDERVORLAGE_OL(AFALL) = False Then
                                    PrintLog("Aufgabe", "* Error bei Delete_Wiedervorlage")
                                    GoTo ExitHereTask
                                End If
                            End If
                        Catch ex As System.Exception
                            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Error: delete WIEDERVORLAGE...")
                            PrintLog("Aufgabe", "* Except on Deleting WIEDERVORLAGE- " & ex.ToString)
                            GoTo ExitHereTask
                        End Try

                    Catch ex As System.Exception
                        PrintLog("Aufgabe", "Pelvetor: FAILED")
                    End Try

' Every task path past the log header ends here, including a failed switch, so the close pairs
' with each switch attempt.
ExitHereTask:
                    ClosePelvetorDB("Aufgabe")
                    PrintLog("Aufgabe", "Ende")
                End If
            End If
        End If
' Shared by both branches for tags that fail conversion or name record 0. It sits after both
' closes, so those paths never touch the database.
exit_here:
    End Sub


End Class
