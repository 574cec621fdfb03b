' Maps rows of the WIEDERVORLAGE table to objects and keeps each write in step with one of two
' follow-up channels. Records owned by the current Windows user (gWinUser) go to
' Wiedervorlage_Outlook when gWVOutlook is set; records owned by anyone else get a
' WIEDERVORLAGE_SYNCH row. A record is keyed by the pair TMNbenutzer plus TMNid, and Update reads
' the stored row first, both for the CheckAEDA comparison and to address the stored key in its
' WHERE clause. Every write builds a positional OleDb command through AddParameter on gCnn and
' runs it with OleCommand, and a False result stops the method before any follow-up. Errors are
' caught with On Error, shown in a message box and turned into False or Nothing.
Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports System.Data.OleDb
Imports A_BO

''' <summary>
''' One class serves both as a record (the TMN properties) and as the accessor whose methods take
''' another instance as argument, as Update does when it creates mWIEDERVORLAGE_ORI only to call
''' Read on it.
''' </summary>
Public Class WIEDERVORLAGE

    ''' <summary>
    ''' Owner part of the key; Delete, Update and Update_OL address rows by this value together with
    ''' mTMNid.
    ''' </summary>
    Private mTMNbenutzer As String
    ''' <summary>
    ''' Id part of the key; Read(Int64) and Update_OLentryid select by it alone, without the owner.
    ''' </summary>
    Private mTMNid As System.Int64
    Private mTMNgfnummer As System.Int64
    Private mTMNmngid As System.Int64
    Private mTMNprojektnr As System.Int64
    Private mTMNkvertragsnr As System.Int64
    Private mTMNwvertragsnr As System.Int64
    Private mTMNdatum As System.DateTime
    Private mTMNsubject As String
    Private mTMNtext As String
    ''' <summary>
    ''' Set to "*" by Insert for the current user's own record and cleared by Update for other
    ''' owners; Update_OL writes whatever the caller passes.
    ''' </summary>
    Private mTMNsynch As String
    ''' <summary>
    ''' Stored as Boolean but exposed as Int32 through TMNerledigt, which converts in both
    ''' directions.
    ''' </summary>
    Private mTMNerledigt As Boolean
    Private mTMNeinheitennr As String
    Private mTMNadnr As System.Int64
    ''' <summary>
    ''' Entry id carried to Wiedervorlage_Outlook and to sync rows; Update empties it whenever the
    ''' owner changes.
    ''' </summary>
    Private mTMNentryid As String
    ''' <summary>
    ''' Normalised by Insert and Update to either "*" or a single space.
    ''' </summary>
    Private mTMNloek As String
    Private mTMNart As String
    ''' <summary>
    ''' Change timestamp; Update hands the stored and the passed value to CheckAEDA before writing,
    ''' and both Insert and Update write Now() instead.
    ''' </summary>
    Private mTMNaeda As System.DateTime
    Private mTMNaeuser As String
    Private mTMNerda As System.DateTime
    Private mTMNeruser As String

    ''' <summary>
    ''' Filled and read only through the underscore properties; no SQL statement in this class reads
    ''' or writes these fields.
    ''' </summary>
    Private m_GFVsort As System.String
    Private m_ADsube As System.String
    Private m_ADtelp As System.String
    Private m_ADtelf As System.String
    Private m_ADmobil1 As System.String
    Private m_ADmobil2 As System.String
    Private m_PJname As System.String
    Private m_PJkurzzeichen As System.String
    Private m_PJbereich As System.String
    Private m_USRname As System.String

    ''' <summary>
    ''' Deletes the row with the record's owner and id, then follows up: the current user's own
    ''' record passes code "L" to Wiedervorlage_Outlook, but only when gWVOutlook is set; another
    ''' owner's record gets a sync row with action "3" addressed to that owner, carrying the entry
    ''' id and gWinUser as sender.
    ''' </summary>
    Public Function Delete_WIEDERVORLAGE(ByVal mWIEDERVORLAGE As WIEDERVORLAGE) As Boolean
        On Error GoTo L0

        Dim tmpCommand As OleDbCommand
        Dim tmpSql As String

        ' OleDb placeholders are positional, so the two parameters below must be added in this
        ' order: owner first, id second.
        tmpSql = "DELETE FROM WIEDERVORLAGE " & _
        "WHERE TMNbenutzer = ? AND TMNid = ?"

        tmpCommand = New OleDbCommand(tmpSql, gCnn)
        AddParameter(tmpCommand, "@TMNbenutzer", mWIEDERVORLAGE.TMNbenutzer)
        AddParameter(tmpCommand, "@TMNid", mWIEDERVORLAGE.TMNid)

        If OleCommand(tmpCommand, "WIEDERVORLAGE") = False Then
            Return False
        End If

        ' Both names are upper-cased, so an owner and a Windows user that differ only in letter
        ' case count as the same user.
        If mWIEDERVORLAGE.TMNbenutzer.ToUpper = gWinUser.ToUpper Then

            If gWVOutlook Then Call Wiedervorlage_Outlook((mWIEDERVORLAGE), "L")

        Else

            Dim mWIEDERVORLAGE_SYNCH As New WIEDERVORLAGE_SYNCH
            mWIEDERVORLAGE_SYNCH.TMSbenutzer = mWIEDERVORLAGE.TMNbenutzer
            mWIEDERVORLAGE_SYNCH.TMSid = mWIEDERVORLAGE.TMNid
            mWIEDERVORLAGE_SYNCH.TMSaktion = "3"
            mWIEDERVORLAGE_SYNCH.TMSentryid = mWIEDERVORLAGE.TMNentryid
            mWIEDERVORLAGE_SYNCH.TMSbenutzervon = gWinUser

            mWIEDERVORLAGE_SYNCH.Insert_WIEDERVORLAGE_SYNCH(mWIEDERVORLAGE_SYNCH)

        End If

        Return True

L0:
        ' Reached only through On Error; the Return True above keeps normal flow from falling into
        ' this handler.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_WIEDERVORLAGE")
        Return False

    End Function

    ''' <summary>
    ''' Same table delete as Delete_WIEDERVORLAGE, but with no Outlook call and no sync row
    ''' afterwards.
    ''' </summary>
    Public Function Delete_WIEDERVORLAGE_OL(ByVal mWIEDERVORLAGE As WIEDERVORLAGE) As Boolean
        On Error GoTo L0

        Dim tmpCommand As OleDbCommand
        Dim tmpSql As String

        tmpSql = "DELETE FROM WIEDERVORLAGE " & _
        "WHERE TMNbenutzer = ? AND TMNid = ?"

        tmpCommand = New OleDbCommand(tmpSql, gCnn)
        AddParameter(tmpCommand, "@TMNbenutzer", mWIEDERVORLAGE.TMNbenutzer)
        AddParameter(tmpCommand, "@TMNid", mWIEDERVORLAGE.TMNid)

        If OleCommand(tmpCommand, "WIEDERVORLAGE") = False Then
            Return False
        End If

        Return True

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_WIEDERVORLAGE_OL")
        Return False

    End Function

    ''' <summary>
    ''' Rewrites the full row under its stored key and then routes the change according to whether
    ''' the owner stayed the same or changed, and whether the old and new owners are the current
    ''' user.
    ''' </summary>
    Public Function Update_WIEDERVORLAGE(ByVal mWIEDERVORLAGE As WIEDERVORLAGE) As Boolean

        Dim tmpCommand As OleDbCommand
        Dim tmpSql As String

        Dim mWIEDERVORLAGE_ORI As New WIEDERVORLAGE

        On Error GoTo L0

        ' Reads the stored row by TMNid alone; if none exists the result is Nothing, the access on
        ' the next line raises an error, and the method ends in L0 returning False.
        mWIEDERVORLAGE_ORI = mWIEDERVORLAGE_ORI.Read_WIEDERVORLAGE(mWIEDERVORLAGE.TMNid)

        ' A False result from CheckAEDA aborts with False before anything is written.
        If CheckAEDA(mWIEDERVORLAGE_ORI.mTMNaeda, mWIEDERVORLAGE.TMNaeda) = False Then Return False

        ' Any value other than "*" becomes a single space; for example "", "x" and Nothing all end
        ' up as " ".
        If Not mWIEDERVORLAGE.TMNloek = "*" Then mWIEDERVORLAGE.TMNloek = " "
        ' Double quotes in the text fields become single quotes; the extra parentheses pass a copy
        ' of the reference, but since WIEDERVORLAGE is a class the changes land on the caller's
        ' object and the return value is not needed.
        Replace_Az((mWIEDERVORLAGE))

        ' A record owned by someone else loses its TMNsynch marker; this comparison uses no
        ' ToUpper, unlike the routing checks below.
        If mWIEDERVORLAGE.TMNbenutzer <> gWinUser Then mWIEDERVORLAGE.TMNsynch = ""

        ' Sets all 21 columns, key columns included, and targets the stored owner and id, so a new
        ' TMNbenutzer moves the record to another owner in place.
        tmpSql = "UPDATE WIEDERVORLAGE " & _
        "set TMNbenutzer = ?" & _
        ", TMNid = ?" & _
        ", TMNgfnummer = ?" & _
        ", TMNmngid = ?" & _
        ", TMNprojektnr = ?" & _
        ", TMNkvertragsnr = ?" & _
        ", TMNwvertragsnr = ?" & _
        ", TMNdatum = ?" & _
        ", TMNsubject = ?" & _
        ", TMNtext = ?" & _
        ", TMNsynch = ?" & _
        ", TMNerledigt = ?" & _
        ", TMNeinheitennr = ?" & _
        ", TMNadnr = ?" & _
        ", TMNart = ?" & _
        ", TMNentryid = ?" & _
        ", TMNloek = ?" & _
        ", TMNaeda = ?" & _
        ", TMNaeuser = ?" & _
        ", TMNerda = ?" & _
        ", TMNeruser = ?" & _
        "  WHERE TMNbenutzer = ? AND TMNid = ?"

        ' Twenty-three parameters for 23 placeholders (21 in SET, 2 in WHERE), added strictly in
        ' placeholder order; OleDb binds by position, not by these names.
        tmpCommand = New OleDbCommand(tmpSql, gCnn)
        AddParameter(tmpCommand, "@TMNbenutzer", mWIEDERVORLAGE.TMNbenutzer)
        AddParameter(tmpCommand, "@TMNid", mWIEDERVORLAGE.TMNid)
        AddParameter(tmpCommand, "@TMNgfnummer", mWIEDERVORLAGE.TMNgfnummer)
        AddParameter(tmpCommand, "@TMNmngid", mWIEDERVORLAGE.TMNmngid)
        AddParameter(tmpCommand, "@TMNprojektnr", mWIEDERVORLAGE.TMNprojektnr)
        AddParameter(tmpCommand, "@TMNkvertragsnr", mWIEDERVORLAGE.TMNkvertragsnr)
        AddParameter(tmpCommand, "@TMNwvertragsnr", mWIEDERVORLAGE.TMNwvertragsnr)
        AddParameter(tmpCommand, "@TMNdatum", mWIEDERVORLAGE.TMNdatum)
        AddParameter(tmpCommand, "@TMNsubject", mWIEDERVORLAGE.TMNsubject)
        AddParameter(tmpCommand, "@TMNtext", mWIEDERVORLAGE.TMNtext)
        AddParameter(tmpCommand, "@TMNsynch", mWIEDERVORLAGE.TMNsynch)
        AddParameter(tmpCommand, "@TMNerledigt", mWIEDERVORLAGE.TMNerledigt)
        AddParameter(tmpCommand, "@TMNeinheitennr", mWIEDERVORLAGE.TMNeinheitennr)
        AddParameter(tmpCommand, "@TMNadnr", mWIEDERVORLAGE.TMNadnr)
        AddParameter(tmpCommand, "@TMNart", mWIEDERVORLAGE.TMNart)
        AddParameter(tmpCommand, "@TMNentryid", mWIEDERVORLAGE.TMNentryid)
        AddParameter(tmpCommand, "@TMNloek", mWIEDERVORLAGE.TMNloek)
        ' TMNaeda and TMNaeuser are stamped here, so the caller's values for them matter only for
        ' the CheckAEDA comparison.
        AddParameter(tmpCommand, "@TMNaeda", Now())
        AddParameter(tmpCommand, "@TMNaeuser", gWinUser)
        AddParameter(tmpCommand, "@TMNerda", mWIEDERVORLAGE.TMNerda)
        AddParameter(tmpCommand, "@TMNeruser", mWIEDERVORLAGE.TMNeruser)
        ' The original key comes from the stored row; TMNidOri equals the TMNid read above, so in
        ' practice only the owner part of the key can change.
        AddParameter(tmpCommand, "@TMNbenutzerOri", mWIEDERVORLAGE_ORI.TMNbenutzer)
        AddParameter(tmpCommand, "@TMNidOri", mWIEDERVORLAGE_ORI.TMNid)

        If OleCommand(tmpCommand, "WIEDERVORLAGE") = False Then
            Return False
        End If

        ' Owner unchanged: the current user's own record passes code "A" to Wiedervorlage_Outlook
        ' (when gWVOutlook is set), and another owner's record gets sync action "2".
        If mWIEDERVORLAGE.TMNbenutzer.ToUpper = mWIEDERVORLAGE_ORI.TMNbenutzer.ToUpper Then

            If mWIEDERVORLAGE.TMNbenutzer.ToUpper = gWinUser.ToUpper Then

                If gWVOutlook Then Call Wiedervorlage_Outlook((mWIEDERVORLAGE), "A")

            Else

                Dim mWIEDERVORLAGE_SYNCH As New WIEDERVORLAGE_SYNCH
                mWIEDERVORLAGE_SYNCH.TMSbenutzer = mWIEDERVORLAGE.TMNbenutzer
                mWIEDERVORLAGE_SYNCH.TMSid = mWIEDERVORLAGE.TMNid
                mWIEDERVORLAGE_SYNCH.TMSaktion = "2"
                mWIEDERVORLAGE_SYNCH.TMSentryid = mWIEDERVORLAGE.TMNentryid
                mWIEDERVORLAGE_SYNCH.TMSbenutzervon = gWinUser

                mWIEDERVORLAGE_SYNCH.Insert_WIEDERVORLAGE_SYNCH(mWIEDERVORLAGE_SYNCH)

            End If

        Else

            ' Owner changed: first the old owner's side, then the new owner's side. Example:
            ' moving a record from the current user to another user passes code "L" to
            ' Wiedervorlage_Outlook, then queues action "1" for the new owner and writes an empty
            ' TMNentryid to the table.
            If mWIEDERVORLAGE_ORI.TMNbenutzer.ToUpper = gWinUser.ToUpper Then

                ' The passed object goes out here, still holding its old TMNentryid because
                ' nothing has cleared it yet.
                If gWVOutlook Then Call Wiedervorlage_Outlook((mWIEDERVORLAGE), "L")

            Else

                ' The old owner's sync row uses the stored row's owner, id and entry id, because
                ' the passed object already carries the new owner.
                Dim mWIEDERVORLAGE_SYNCH As New WIEDERVORLAGE_SYNCH
                mWIEDERVORLAGE_SYNCH.TMSbenutzer = mWIEDERVORLAGE_ORI.TMNbenutzer
                mWIEDERVORLAGE_SYNCH.TMSid = mWIEDERVORLAGE_ORI.TMNid
                mWIEDERVORLAGE_SYNCH.TMSaktion = "3"
                mWIEDERVORLAGE_SYNCH.TMSentryid = mWIEDERVORLAGE_ORI.TMNentryid
                mWIEDERVORLAGE_SYNCH.TMSbenutzervon = gWinUser

                mWIEDERVORLAGE_SYNCH.Insert_WIEDERVORLAGE_SYNCH(mWIEDERVORLAGE_SYNCH)

                ' The entry id is cleared in memory and in the table;
                ' Update_WIEDERVORLAGE_OLentryid matches by TMNid only.
                mWIEDERVORLAGE.TMNentryid = ""
                mWIEDERVORLAGE.Update_WIEDERVORLAGE_OLentryid((mWIEDERVORLAGE))

            End If

            If mWIEDERVORLAGE.TMNbenutzer.ToUpper = gWinUser.ToUpper Then

                If gWVOutlook Then
                    ' Cleared before code "N" is passed, so the call sees an empty entry id rather
                    ' than the old owner's.
                    mWIEDERVORLAGE.TMNentryid = ""
                    Call Wiedervorlage_Outlook((mWIEDERVORLAGE), "N")
                End If

            Else

                ' Action "1" with no TMSentryid set, the same shape Insert_WIEDERVORLAGE queues
                ' for another owner's new record.
                Dim mWIEDERVORLAGE_SYNCH As New WIEDERVORLAGE_SYNCH

                mWIEDERVORLAGE_SYNCH.TMSbenutzer = mWIEDERVORLAGE.TMNbenutzer
                mWIEDERVORLAGE_SYNCH.TMSid = mWIEDERVORLAGE.TMNid
                mWIEDERVORLAGE_SYNCH.TMSaktion = "1"
                mWIEDERVORLAGE_SYNCH.TMSbenutzervon = gWinUser

                mWIEDERVORLAGE_SYNCH.Insert_WIEDERVORLAGE_SYNCH(mWIEDERVORLAGE_SYNCH)

                mWIEDERVORLAGE.TMNentryid = ""
                mWIEDERVORLAGE.Update_WIEDERVORLAGE_OLentryid((mWIEDERVORLAGE))

            End If

        End If

        Return True

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update WIEDERVORLAGE")
        Return False

    End Function

    ''' <summary>
    ''' Writes only the date, done flag, sync marker, subject, text and entry id for the
    ''' owner-and-id key. It does no CheckAEDA check, stamps no TMNaeda or TMNaeuser, leaves TMNloek
    ''' as stored and makes no Outlook or sync follow-up.
    ''' </summary>
    Public Function Update_WIEDERVORLAGE_OL(ByVal mWIEDERVORLAGE As WIEDERVORLAGE) As Boolean
        On Error GoTo L0

        Dim tmpCommand As OleDbCommand
        Dim tmpSql As String

        Replace_Az((mWIEDERVORLAGE))

        ' Six SET placeholders come first, then the two WHERE placeholders; the parameters below
        ' follow that order.
        tmpSql = "UPDATE WIEDERVORLAGE " & _
        "set TMNdatum = ?" & _
        ", TMNerledigt = ?" & _
        ", TMNsynch = ?" & _
        ", TMNsubject = ?" & _
        ", TMNtext = ?" & _
        ", TMNentryid = ?" & _
        "  WHERE TMNbenutzer = ? AND TMNid = ?"

        tmpCommand = New OleDbCommand(tmpSql, gCnn)
        AddParameter(tmpCommand, "@TMNdatum", mWIEDERVORLAGE.TMNdatum)
        AddParameter(tmpCommand, "@TMNerledigt", mWIEDERVORLAGE.TMNerledigt)
        AddParameter(tmpCommand, "@TMNsynch", mWIEDERVORLAGE.TMNsynch)
        AddParameter(tmpCommand, "@TMNsubject", mWIEDERVORLAGE.TMNsubject)
        AddParameter(tmpCommand, "@TMNtext", mWIEDERVORLAGE.TMNtext)
        AddParameter(tmpCommand, "@TMNentryid", mWIEDERVORLAGE.TMNentryid)
        AddParameter(tmpCommand, "@TMNbenutzer", mWIEDERVORLAGE.TMNbenutzer)
        AddParameter(tmpCommand, "@TMNid", mWIEDERVORLAGE.TMNid)

        If OleCommand(tmpCommand, "WIEDERVORLAGE") = False Then
            Return False
        End If

        Return True

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update WIEDERVORLAGE_OL")
        Return False

    End Function

    ''' <summary>
    ''' Writes TMNentryid to every row with this TMNid, whatever its owner; AddParameter writes an
    ''' entry id of Nothing as an empty string.
    ''' </summary>
    Public Function Update_WIEDERVORLAGE_OLentryid(ByVal mWIEDERVORLAGE As WIEDERVORLAGE) As Boolean

        Dim tmpCommand As OleDbCommand
        Dim tmpSql As String

        Dim mWIEDERVORLAGE_ORI As New WIEDERVORLAGE

        On Error GoTo L0

        tmpSql = "UPDATE WIEDERVORLAGE " & _
        "set TMNentryid = ?" & _
        "  WHERE TMNid = ?"

        tmpCommand = New OleDbCommand(tmpSql, gCnn)
        AddParameter(tmpCommand, "@TMNentryid", mWIEDERVORLAGE.TMNentryid)
        AddParameter(tmpCommand, "@TMNid", mWIEDERVORLAGE.TMNid)

        If OleCommand(tmpCommand, "WIEDERVORLAGE") = False Then
            Return False
        End If

        Return True

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update WIEDERVORLAGE_OLentryid")
        Return False

    End Function

    ''' <summary>
    ''' Inserts the record with fresh creation and change stamps, then announces it either to the
    ''' Outlook side or to the other owner through a sync row.
    ''' </summary>
    Public Function Insert_WIEDERVORLAGE(ByVal mWIEDERVORLAGE As WIEDERVORLAGE) As Boolean
        On Error GoTo L0

        If Not mWIEDERVORLAGE.TMNloek = "*" Then mWIEDERVORLAGE.TMNloek = " "
        Replace_Az((mWIEDERVORLAGE))

        ' Marks the current user's own record with "*"; for other owners the caller's TMNsynch
        ' value is kept.
        If mWIEDERVORLAGE.TMNbenutzer = gWinUser Then mWIEDERVORLAGE.TMNsynch = "*"

        Dim tmpSql As String = "INSERT INTO WIEDERVORLAGE " & _
        "(TMNbenutzer, TMNid, TMNgfnummer, TMNmngid, TMNprojektnr, TMNkvertragsnr, TMNwvertragsnr, TMNdatum, TMNsubject, TMNtext, TMNsynch, TMNerledigt, TMNeinheitennr, TMNadnr, TMNart, TMNentryid, TMNloek, TMNaeda, TMNaeuser, TMNerda, TMNeruser) " & _
        "VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        Dim tmpCommand As OleDbCommand = New OleDbCommand(tmpSql, gCnn)
        AddParameter(tmpCommand, "@TMNbenutzer", mWIEDERVORLAGE.TMNbenutzer)
        AddParameter(tmpCommand, "@TMNid", mWIEDERVORLAGE.TMNid)
        AddParameter(tmpCommand, "@TMNgfnummer", mWIEDERVORLAGE.TMNgfnummer)
        AddParameter(tmpCommand, "@TMNmngid", mWIEDERVORLAGE.TMNmngid)
        AddParameter(tmpCommand, "@TMNprojektnr", mWIEDERVORLAGE.TMNprojektnr)
        AddParameter(tmpCommand, "@TMNkvertragsnr", mWIEDERVORLAGE.TMNkvertragsnr)
        AddParameter(tmpCommand, "@TMNwvertragsnr", mWIEDERVORLAGE.TMNwvertragsnr)
        AddParameter(tmpCommand, "@TMNdatum", mWIEDERVORLAGE.TMNdatum)
        AddParameter(tmpCommand, "@TMNsubject", mWIEDERVORLAGE.TMNsubject)
        AddParameter(tmpCommand, "@TMNtext", mWIEDERVORLAGE.TMNtext)
        AddParameter(tmpCommand, "@TMNsynch", mWIEDERVORLAGE.TMNsynch)
        AddParameter(tmpCommand, "@TMNerledigt", mWIEDERVORLAGE.TMNerledigt)
        AddParameter(tmpCommand, "@TMNeinheitennr", mWIEDERVORLAGE.TMNeinheitennr)
        AddParameter(tmpCommand, "@TMNadnr", mWIEDERVORLAGE.TMNadnr)
        AddParameter(tmpCommand, "@TMNart", mWIEDERVORLAGE.TMNart)
        AddParameter(tmpCommand, "@TMNentryid", mWIEDERVORLAGE.TMNentryid)
        AddParameter(tmpCommand, "@TMNloek", mWIEDERVORLAGE.TMNloek)
        ' Creation and change stamps are both set to Now() and gWinUser, so the caller's TMNaeda,
        ' TMNerda, TMNaeuser and TMNeruser are ignored on insert.
        AddParameter(tmpCommand, "@TMNaeda", Now())
        AddParameter(tmpCommand, "@TMNaeuser", gWinUser)
        AddParameter(tmpCommand, "@TMNerda", Now())
        AddParameter(tmpCommand, "@TMNeruser", gWinUser)

        If OleCommand(tmpCommand, "WIEDERVORLAGE") = False Then
            Return False
        End If

        ' The current user's own record passes code "N" to Wiedervorlage_Outlook only when
        ' gWVOutlook is set, so an own record with gWVOutlook off gets no follow-up at all.
        If mWIEDERVORLAGE.TMNbenutzer = gWinUser And gWVOutlook = True Then
            Call Wiedervorlage_Outlook((mWIEDERVORLAGE), "N")
        End If

        ' Another owner's record gets sync action "1", addressed to that owner, with gWinUser as
        ' sender.
        If mWIEDERVORLAGE.TMNbenutzer <> gWinUser Then

            Dim mWIEDERVORLAGE_SYNCH As New WIEDERVORLAGE_SYNCH

            mWIEDERVORLAGE_SYNCH.TMSbenutzer = mWIEDERVORLAGE.TMNbenutzer
            mWIEDERVORLAGE_SYNCH.TMSid = mWIEDERVORLAGE.TMNid
            mWIEDERVORLAGE_SYNCH.TMSaktion = "1"
            mWIEDERVORLAGE_SYNCH.TMSbenutzervon = gWinUser

            mWIEDERVORLAGE_SYNCH.Insert_WIEDERVORLAGE_SYNCH(mWIEDERVORLAGE_SYNCH)

        End If

        Return True

L0:
        ' DupKeyError judges from the error text whether the key pair already exists; both
        ' branches return False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert WIEDERVORLAGE")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert WIEDERVORLAGE")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the first row with this TMNid as a new object, or Nothing when no row matches or an
    ''' error occurs; the owner is not part of the lookup, so if several owners share an id, the
    ''' first row read is the one returned.
    ''' </summary>
    Public Function Read_WIEDERVORLAGE(ByVal nTMNid As System.Int64) As CALTEZO.WIEDERVORLAGE

        Dim mWIEDERVORLAGErec As New WIEDERVORLAGE

        On Error GoTo L0

        ' The id is an Int64, so concatenating it adds only digits and perhaps a minus sign to the
        ' SQL text.
        Dim tmpSql As String = "SELECT * " & _
        "FROM WIEDERVORLAGE WHERE TMNid = " & nTMNid

        Dim tmpCommand As OleDbCommand = New OleDbCommand(tmpSql, gCnn)
        Dim tmpReader As OleDbDataReader
        tmpReader = tmpCommand.ExecuteReader()
        ' The result of Read is ignored; HasRows decides, and only the current (first) row is
        ' mapped.
        tmpReader.Read()

        If tmpReader.HasRows Then
            ' CheckDBNull is given the target kind for each column, and each result is assigned
            ' through the property, so TMNerledigt goes through its Integer-to-Boolean conversion.
            mWIEDERVORLAGErec.TMNbenutzer = CheckDBNull(tmpReader.Item("TMNbenutzer"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNid = CheckDBNull(tmpReader.Item("TMNid"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNgfnummer = CheckDBNull(tmpReader.Item("TMNgfnummer"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNmngid = CheckDBNull(tmpReader.Item("TMNmngid"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNprojektnr = CheckDBNull(tmpReader.Item("TMNprojektnr"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNkvertragsnr = CheckDBNull(tmpReader.Item("TMNkvertragsnr"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNwvertragsnr = CheckDBNull(tmpReader.Item("TMNwvertragsnr"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNdatum = CheckDBNull(tmpReader.Item("TMNdatum"), enumObjectType.DTmType)
            mWIEDERVORLAGErec.TMNsubject = CheckDBNull(tmpReader.Item("TMNsubject"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNtext = CheckDBNull(tmpReader.Item("TMNtext"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNsynch = CheckDBNull(tmpReader.Item("TMNsynch"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNerledigt = CheckDBNull(tmpReader.Item("TMNerledigt"), enumObjectType.BoolType)
            mWIEDERVORLAGErec.TMNeinheitennr = CheckDBNull(tmpReader.Item("TMNeinheitennr"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNadnr = CheckDBNull(tmpReader.Item("TMNadnr"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNart = CheckDBNull(tmpReader.Item("TMNart"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNentryid = CheckDBNull(tmpReader.Item("TMNentryid"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNloek = CheckDBNull(tmpReader.Item("TMNloek"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNaeda = CheckDBNull(tmpReader.Item("TMNaeda"), enumObjectType.DTmType)
            mWIEDERVORLAGErec.TMNaeuser = CheckDBNull(tmpReader.Item("TMNaeuser"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNerda = CheckDBNull(tmpReader.Item("TMNerda"), enumObjectType.DTmType)
            mWIEDERVORLAGErec.TMNeruser = CheckDBNull(tmpReader.Item("TMNeruser"), enumObjectType.StrType)
        Else
            mWIEDERVORLAGErec = Nothing
        End If

        tmpReader.Close()
        Return mWIEDERVORLAGErec

L0:
        ' Closes the reader if the error struck after it opened, then reports the error and
        ' returns Nothing, the same result as a missing row.
        If tmpReader IsNot Nothing AndAlso Not tmpReader.IsClosed Then tmpReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_WIEDERVORLAGE")
        Return Nothing

    End Function

    ''' <summary>
    ''' Looks up by TMNentryid with a bound parameter; Nothing is sent as an empty string, so it
    ''' matches rows stored with an empty entry id and returns the first such row.
    ''' </summary>
    Public Function Read_WIEDERVORLAGE(ByVal nTMNentryid As String) As CALTEZO.WIEDERVORLAGE

        Dim mWIEDERVORLAGErec As New WIEDERVORLAGE

        On Error GoTo L0

        Dim tmpSql As String = "SELECT * " & _
            "FROM WIEDERVORLAGE WHERE TMNentryid = ?"

        Dim tmpCommand As OleDbCommand = New OleDbCommand(tmpSql, gCnn)
        tmpCommand.Parameters.AddWithValue("@TMNentryid", If(nTMNentryid, ""))
        Dim tmpReader As OleDbDataReader

        tmpReader = tmpCommand.ExecuteReader()
        tmpReader.Read()

        If tmpReader.HasRows Then
            mWIEDERVORLAGErec.TMNbenutzer = CheckDBNull(tmpReader.Item("TMNbenutzer"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNid = CheckDBNull(tmpReader.Item("TMNid"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNgfnummer = CheckDBNull(tmpReader.Item("TMNgfnummer"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNmngid = CheckDBNull(tmpReader.Item("TMNmngid"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNprojektnr = CheckDBNull(tmpReader.Item("TMNprojektnr"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNkvertragsnr = CheckDBNull(tmpReader.Item("TMNkvertragsnr"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNwvertragsnr = CheckDBNull(tmpReader.Item("TMNwvertragsnr"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNdatum = CheckDBNull(tmpReader.Item("TMNdatum"), enumObjectType.DTmType)
            mWIEDERVORLAGErec.TMNsubject = CheckDBNull(tmpReader.Item("TMNsubject"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNtext = CheckDBNull(tmpReader.Item("TMNtext"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNsynch = CheckDBNull(tmpReader.Item("TMNsynch"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNerledigt = CheckDBNull(tmpReader.Item("TMNerledigt"), enumObjectType.BoolType)
            mWIEDERVORLAGErec.TMNeinheitennr = CheckDBNull(tmpReader.Item("TMNeinheitennr"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNadnr = CheckDBNull(tmpReader.Item("TMNadnr"), enumObjectType.LngType)
            mWIEDERVORLAGErec.TMNart = CheckDBNull(tmpReader.Item("TMNart"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNentryid = CheckDBNull(tmpReader.Item("TMNentryid"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNloek = CheckDBNull(tmpReader.Item("TMNloek"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNaeda = CheckDBNull(tmpReader.Item("TMNaeda"), enumObjectType.DTmType)
            mWIEDERVORLAGErec.TMNaeuser = CheckDBNull(tmpReader.Item("TMNaeuser"), enumObjectType.StrType)
            mWIEDERVORLAGErec.TMNerda = CheckDBNull(tmpReader.Item("TMNerda"), enumObjectType.DTmType)
            mWIEDERVORLAGErec.TMNeruser = CheckDBNull(tmpReader.Item("TMNeruser"), enumObjectType.StrType)
        Else
            mWIEDERVORLAGErec = Nothing
        End If

        tmpReader.Close()
        Return mWIEDERVORLAGErec

L0:
        ' Same cleanup as in the Int64 overload: close the reader if it is open, report, return
        ' Nothing.
        If tmpReader IsNot Nothing AndAlso Not tmpReader.IsClosed Then tmpReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_WIEDERVORLAGE")
        Return Nothing

    End Function

    ''' <summary>
    ''' The parameter has no declared type, so it is Object and every property access below is
    ''' late-bound; a caller must pass a WIEDERVORLAGE, or the access fails at run time and lands in
    ''' the caller's On Error handler.
    ''' </summary>
    Private Function Replace_Az(ByVal mWIEDERVORLAGE) As CALTEZO.WIEDERVORLAGE

        ' Each double quote becomes a single quote, so a subject like Projekt "Nord" turns into
        ' Projekt 'Nord'; TMNentryid, TMNsynch and TMNart are not touched.
        mWIEDERVORLAGE.TMNbenutzer = Replace(mWIEDERVORLAGE.TMNbenutzer, """", "'")
        mWIEDERVORLAGE.TMNsubject = Replace(mWIEDERVORLAGE.TMNsubject, """", "'")
        mWIEDERVORLAGE.TMNtext = Replace(mWIEDERVORLAGE.TMNtext, """", "'")
        mWIEDERVORLAGE.TMNeinheitennr = Replace(mWIEDERVORLAGE.TMNeinheitennr, """", "'")
        mWIEDERVORLAGE.TMNloek = Replace(mWIEDERVORLAGE.TMNloek, """", "'")
        mWIEDERVORLAGE.TMNaeuser = Replace(mWIEDERVORLAGE.TMNaeuser, """", "'")
        mWIEDERVORLAGE.TMNeruser = Replace(mWIEDERVORLAGE.TMNeruser, """", "'")

        Return mWIEDERVORLAGE

    End Function

    ''' <summary>
    ''' Shared helper for every write command: DateTime values get an explicit OleDbType.Date
    ''' parameter instead of the type AddWithValue would infer, and a value of Nothing is written as
    ''' an empty string rather than as null.
    ''' </summary>
    Private Shared Sub AddParameter(ByVal cmd As OleDbCommand, ByVal name As String, ByVal value As Object)
        If TypeOf value Is DateTime Then
            cmd.Parameters.Add(name, OleDbType.Date).Value = value
        Else
            ' Boxed value types such as Int64 or the Integer from TMNerledigt are never Nothing,
            ' so the empty-string fallback matters only for string fields.
            cmd.Parameters.AddWithValue(name, If(value, CObj("")))
        End If
    End Sub

#Region "Eigenschaften"

    Public Property TMNbenutzer() As String
        Get
            TMNbenutzer = mTMNbenutzer
        End Get
        Set(ByVal Value As String)
            mTMNbenutzer = Value
        End Set
    End Property

    Public Property TMNid() As System.Int64
        Get
            TMNid = mTMNid
        End Get
        Set(ByVal Value As System.Int64)
            mTMNid = Value
        End Set
    End Property

    Public Property TMNgfnummer() As System.Int64
        Get
            TMNgfnummer = mTMNgfnummer
        End Get
        Set(ByVal Value As System.Int64)
            mTMNgfnummer = Value
        End Set
    End Property

    Public Property TMNmngid() As System.Int64
        Get
            TMNmngid = mTMNmngid
        End Get
        Set(ByVal Value As System.Int64)
            mTMNmngid = Value
        End Set
    End Property

    Public Property TMNprojektnr() As System.Int64
        Get
            TMNprojektnr = mTMNprojektnr
        End Get
        Set(ByVal Value As System.Int64)
            mTMNprojektnr = Value
        End Set
    End Property

    Public Property TMNkvertragsnr() As System.Int64
        Get
            TMNkvertragsnr = mTMNkvertragsnr
        End Get
        Set(ByVal Value As System.Int64)
            mTMNkvertragsnr = Value
        End Set
    End Property

    Public Property TMNwvertragsnr() As System.Int64
        Get
            TMNwvertragsnr = mTMNwvertragsnr
        End Get
        Set(ByVal Value As System.Int64)
            mTMNwvertragsnr = Value
        End Set
    End Property

    ''' <summary>
    ''' A DateTime, so AddParameter binds it as OleDbType.Date.
    ''' </summary>
    Public Property TMNdatum() As System.DateTime
        Get
            TMNdatum = mTMNdatum
        End Get
        Set(ByVal Value As System.DateTime)
            mTMNdatum = Value
        End Set
    End Property

    Public Property TMNsubject() As String
        Get
            TMNsubject = mTMNsubject
        End Get
        Set(ByVal Value As String)
            mTMNsubject = Value
        End Set
    End Property

    Public Property TMNtext() As String
        Get
            TMNtext = mTMNtext
        End Get
        Set(ByVal Value As String)
            mTMNtext = Value
        End Set
    End Property

    Public Property TMNsynch() As String
        Get
            TMNsynch = mTMNsynch
        End Get
        Set(ByVal Value As String)
            mTMNsynch = Value
        End Set
    End Property

    Public Property TMNerledigt() As System.Int32
        Get
            ' CType(True, Integer) gives -1 in VB, so a record marked done reads back as -1 and
            ' AddParameter writes -1, not 1.
            TMNerledigt = CType(mTMNerledigt, Integer)
        End Get
        Set(ByVal Value As Integer)
            ' Any non-zero value counts as True: 1, -1 and 5 all read back as -1, and only 0 reads
            ' back as 0.
            mTMNerledigt = CType(Value, Boolean)
        End Set
    End Property

    Public Property TMNeinheitennr() As String
        Get
            TMNeinheitennr = mTMNeinheitennr
        End Get
        Set(ByVal Value As String)
            mTMNeinheitennr = Value
        End Set
    End Property

    Public Property TMNadnr() As System.Int64
        Get
            TMNadnr = mTMNadnr
        End Get
        Set(ByVal Value As System.Int64)
            mTMNadnr = Value
        End Set
    End Property

    Public Property TMNentryid() As String
        Get
            TMNentryid = mTMNentryid
        End Get
        Set(ByVal Value As String)
            mTMNentryid = Value
        End Set
    End Property

    Public Property TMNloek() As String
        Get
            TMNloek = mTMNloek
        End Get
        Set(ByVal Value As String)
            mTMNloek = Value
        End Set
    End Property

    Public Property TMNart() As String
        Get
            TMNart = mTMNart
        End Get
        Set(ByVal Value As String)
            mTMNart = Value
        End Set
    End Property

    Public Property TMNaeda() As System.DateTime
        Get
            TMNaeda = mTMNaeda
        End Get
        Set(ByVal Value As System.DateTime)
            mTMNaeda = Value
        End Set
    End Property

    Public Property TMNaeuser() As String
        Get
            TMNaeuser = mTMNaeuser
        End Get
        Set(ByVal Value As String)
            mTMNaeuser = Value
        End Set
    End Property

    ''' <summary>
    ''' Set from the row by Read; Insert ignores it and stamps Now(), while Update writes it back
    ''' unchanged.
    ''' </summary>
    Public Property TMNerda() As System.DateTime
        Get
            TMNerda = mTMNerda
        End Get
        Set(ByVal Value As System.DateTime)
            mTMNerda = Value
        End Set
    End Property

    Public Property TMNeruser() As String
        Get
            TMNeruser = mTMNeruser
        End Get
        Set(ByVal Value As String)
            mTMNeruser = Value
        End Set
    End Property

    'PlaceHolder
    Public Property _GFVsort() As String
        Get
            ' The underscore properties are plain get/set over the m_ fields, with no conversion
            ' and no validation.
            Return Me.m_GFVsort
        End Get
        Set(ByVal Value As String)
            Me.m_GFVsort = Value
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

    Public Property _ADtelp() As String
        Get
            Return Me.m_ADtelp
        End Get
        Set(ByVal Value As String)
            Me.m_ADtelp = Value
        End Set
    End Property

    Public Property _ADtelf() As String
        Get
            Return Me.m_ADtelf
        End Get
        Set(ByVal Value As String)
            Me.m_ADtelf = Value
        End Set
    End Property

    Public Property _ADmobil1() As String
        Get
            Return Me.m_ADmobil1
        End Get
        Set(ByVal Value As String)
            Me.m_ADmobil1 = Value
        End Set
    End Property

    Public Property _ADmobil2() As String
        Get
            Return Me.m_ADmobil2
        End Get
        Set(ByVal Value As String)
            Me.m_ADmobil2 = Value
        End Set
    End Property

    Public Property _PJname() As String
        Get
            Return Me.m_PJname
        End Get
        Set(ByVal Value As String)
            Me.m_PJname = Value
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

    Public Property _USRname() As String
        Get
            Return Me.m_USRname
        End Get
        Set(ByVal Value As String)
            Me.m_USRname = Value
        End Set
    End Property

#End Region

End Class
