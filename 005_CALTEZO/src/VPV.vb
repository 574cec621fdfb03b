Imports System.Data.SqlClient

Imports GCON.syFunktionen
Imports GCON.syKonstanten
''' <summary>
''' Holds one index value, identified by the pair VPVguid and VPVdatum. The instance functions read
''' and write the database through the VPV object passed to them, not through Me, and each write
''' also updates MVERTRAG rows that point at the same guid and date.
''' </summary>
Public Class VPV

    Dim mVPVguid As String
    Dim mVPVdatum As DateTime
    Dim mVPVwert As Decimal


    ''' <summary>
    ''' The date literal depends on gDBsql. With "S" it is the short date in the current culture,
    ''' wrapped in single quotes. Otherwise it is the invariant #MM/dd/yyyy# form, so day 5 of month
    ''' 3 becomes #03/05/…#. The VPV row is deleted first, and only then are MVKvpiwert values reset
    ''' to 0 on the matching contracts. The two statements run separately, so if the second one
    ''' fails, the VPV row is already gone.
    ''' </summary>
    Function Delete_VPV(ByVal mVPV As VPV) As Boolean
        On Error GoTo FehlerdieserRoutine

        Dim aoleCommand As OleDb.OleDbCommand
        Dim gSQL As String
        Dim todatum As String

        If gDBsql = "S" Then
            todatum = "'" & mVPV.VPVdatum.ToShortDateString & "'"
        Else
            todatum = mVPV.VPVdatum.ToString("#MM/dd/yyyy#", Globalization.DateTimeFormatInfo.InvariantInfo)
        End If

        gSQL = "DELETE FROM VPV WHERE VPVguid = ? AND VPV.VPVdatum = " & todatum
        aoleCommand = New OleDb.OleDbCommand(gSQL, gCnn)
        ' OleDb binds ? placeholders by position, not by name. A guid of Nothing is sent as an
        ' empty string, so the parameter always has a value.
        aoleCommand.Parameters.AddWithValue("VPVguid", If(mVPV.VPVguid, ""))
        If OleCommand(aoleCommand, "VPV") = False Then
            Return False

        End If
        'löschen vpi in MVertrag
        gSQL = "UPDATE MVERTRAG SET MVKvpiwert = 0 WHERE MVKvpi = ? and MVKvpidatum = " & todatum

        aoleCommand = New OleDb.OleDbCommand(gSQL, gCnn)
        aoleCommand.Parameters.AddWithValue("MVKvpi", If(mVPV.VPVguid, ""))
        If OleCommand(aoleCommand, "MVERTRAG") = False Then
            Return False

        End If

        Return True
        Exit Function
FehlerdieserRoutine:
        MsgBox(Err.Number.ToString & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_VPV")
        Return False
    End Function

    ''' <summary>
    ''' Uses the same date literal rules as Delete_VPV. The SET part writes back the same guid and
    ''' date and the new VPVwert, and the WHERE part finds the row by guid and date. Because of
    ''' that, only the value actually changes. The new value is then copied into MVKvpiwert of every
    ''' contract that references this guid and date.
    ''' </summary>
    Function Update_VPV(ByVal mVPV As VPV) As Boolean
        On Error GoTo FehlerdieserRoutine

        Dim aoleCommand As OleDb.OleDbCommand
        Dim gSQL As String
        Dim todatum As String

        If gDBsql = "S" Then
            todatum = "'" & mVPV.VPVdatum.ToShortDateString & "'"
        Else
            todatum = mVPV.VPVdatum.ToString("#MM/dd/yyyy#", Globalization.DateTimeFormatInfo.InvariantInfo)
        End If


        gSQL = "UPDATE VPV set " &
                "VPVguid = ?" &
                ", VPVdatum = " & gAZ & mVPV.VPVdatum & gAZ &
                ", VPVwert = " & gAZ & StrFld(mVPV.VPVwert) & gAZ &
                "  WHERE VPVguid = ? and VPVdatum = " & todatum

        aoleCommand = New OleDb.OleDbCommand(gSQL, gCnn)
        ' The parameters are added in placeholder order: the first fills VPVguid in SET, the
        ' second fills the WHERE condition. Both hold the same guid.
        aoleCommand.Parameters.AddWithValue("VPVguidNeu", If(mVPV.VPVguid, ""))
        aoleCommand.Parameters.AddWithValue("VPVguid", If(mVPV.VPVguid, ""))
        If OleCommand(aoleCommand, "VPV") = False Then
            Return False

        End If
        'aktualisieren vpi in MVertrag
        gSQL = "UPDATE MVERTRAG SET MVKvpiwert = " & gAZ & StrFld(mVPV.VPVwert) & gAZ & " WHERE MVKvpi = ? and MVKvpidatum = " & todatum
        aoleCommand = New OleDb.OleDbCommand(gSQL, gCnn)
        aoleCommand.Parameters.AddWithValue("MVKvpi", If(mVPV.VPVguid, ""))
        If OleCommand(aoleCommand, "MVERTRAG") = False Then
            Return False

        End If

        Return True
        Exit Function
FehlerdieserRoutine:
        MsgBox(Err.Number.ToString & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update VPV")
        Return False
    End Function
    ''' <summary>
    ''' Inserts the row, then copies the value into MVKvpiwert of the contracts that reference this
    ''' guid and date. The UPDATE uses the same database-dependent date literal as Delete_VPV and
    ''' Update_VPV. If the INSERT fails, the contracts are not touched.
    ''' </summary>
    Function Insert_VPV(ByVal mVPV As VPV) As Boolean
        On Error GoTo FehlerdieserRoutine

        Dim aoleCommand As OleDb.OleDbCommand
        Dim gSQL As String

        gSQL = "INSERT INTO VPV (VPVguid, VPVdatum, VPVwert) VALUES (?, " & gAZ & mVPV.VPVdatum & gAZ & ", " & gAZ & StrFld(mVPV.VPVwert) & gAZ & ")"
        aoleCommand = New OleDb.OleDbCommand(gSQL, gCnn)
        aoleCommand.Parameters.AddWithValue("VPVguid", If(mVPV.VPVguid, ""))
        If OleCommand(aoleCommand, "VPV") = False Then
            Return False

        End If
        'eintragen in MVertrag
        gSQL = "UPDATE MVERTRAG SET MVKvpiwert = " & gAZ & StrFld(mVPV.VPVwert) & gAZ & " WHERE MVKvpi = ? and MVKvpidatum = " & If(gDBsql = "S", "'" & mVPV.VPVdatum.ToShortDateString & "'", mVPV.VPVdatum.ToString("#MM/dd/yyyy#", Globalization.DateTimeFormatInfo.InvariantInfo))
        aoleCommand = New OleDb.OleDbCommand(gSQL, gCnn)
        aoleCommand.Parameters.AddWithValue("MVKvpi", If(mVPV.VPVguid, ""))
        If OleCommand(aoleCommand, "MVERTRAG") = False Then
            Return False

        End If

        Return True
        Exit Function
FehlerdieserRoutine:
        ' A duplicate guid and date is recognised from the error text by DupKeyError and gets its
        ' own message. Every failure returns False.
        If DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert VPV")
            Return False

        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert VPV")
            Return False

        End If
    End Function


    ''' <summary>
    ''' Returns a new VPV filled from the first row matching guid and date, or Nothing when there is
    ''' no match or an error occurs. Read is called once, so any further matching rows are ignored.
    ''' </summary>
    Function Read_VPV(ByVal nVPVguid As String, ByVal nVPVdatum As DateTime) As VPV

        Dim lVPV As New VPV


        On Error GoTo Fehler2

        Dim todatum As String

        If gDBsql = "S" Then
            todatum = "'" & nVPVdatum.ToShortDateString & "'"
        Else
            todatum = nVPVdatum.ToString("#MM/dd/yyyy#", Globalization.DateTimeFormatInfo.InvariantInfo)
        End If

        Dim asql As String

        asql = "SELECT * FROM VPV WHERE VPVguid = ? and VPVdatum  = " & todatum

        Dim aoleCommand As OleDb.OleDbCommand
        Dim aoleReader As OleDb.OleDbDataReader


        aoleCommand = New OleDb.OleDbCommand(asql, gCnn)
        aoleCommand.Parameters.AddWithValue("VPVguid", If(nVPVguid, ""))
        aoleReader = aoleCommand.ExecuteReader
        aoleReader.Read()

        ' HasRows reports whether the query returned any row at all. Together with the earlier
        ' Read, this means the Item calls only run when the reader is positioned on a row.
        If aoleReader.HasRows = True Then

            lVPV.VPVguid = CheckDBNull(aoleReader.Item("VPVguid"), enumObjectType.TypeString)
            lVPV.VPVdatum = CheckDBNull(aoleReader.Item("VPVdatum"), enumObjectType.TypeDate)
            lVPV.VPVwert = CheckDBNull(aoleReader.Item("VPVwert"), enumObjectType.TypeDecimal)

        Else
            lVPV = Nothing
        End If

        aoleReader.Close()

        Return lVPV

        Exit Function
Fehler2:
        If aoleReader IsNot Nothing AndAlso Not aoleReader.IsClosed Then aoleReader.Close()
        MsgBox(Err.Number.ToString & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_VPV")
        Return Nothing

    End Function
    ''' <summary>
    ''' Shared, so it can be called without a VPV instance. No row gives Nothing, which for a
    ''' Decimal is 0, and an error also returns 0. A caller therefore cannot tell a missing row or
    ''' an error from a stored value of 0.
    ''' </summary>
    Shared Function Read_VPV_wert(ByVal nVPVguid As String, ByVal nVPVdatum As DateTime) As Decimal

        Dim lVPVwert As Decimal


        On Error GoTo Fehler2

        Dim todatum As String

        If gDBsql = "S" Then
            todatum = "'" & nVPVdatum.ToShortDateString & "'"
        Else
            todatum = nVPVdatum.ToString("#MM/dd/yyyy#", Globalization.DateTimeFormatInfo.InvariantInfo)
        End If

        Dim asql As String

        asql = "SELECT VPVwert FROM VPV WHERE VPVguid = ? and VPVdatum  = " & todatum

        Dim aoleCommand As OleDb.OleDbCommand
        Dim aoleReader As OleDb.OleDbDataReader


        aoleCommand = New OleDb.OleDbCommand(asql, gCnn)
        aoleCommand.Parameters.AddWithValue("VPVguid", If(nVPVguid, ""))
        aoleReader = aoleCommand.ExecuteReader
        aoleReader.Read()

        If aoleReader.HasRows = True Then


            lVPVwert = CheckDBNull(aoleReader.Item("VPVwert"), enumObjectType.TypeDecimal)

        Else
            lVPVwert = Nothing
        End If

        aoleReader.Close()

        Return lVPVwert

        Exit Function
Fehler2:
        If aoleReader IsNot Nothing AndAlso Not aoleReader.IsClosed Then aoleReader.Close()
        MsgBox(Err.Number.ToString & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_VPV_wert")
        Return Nothing

    End Function

    Public Property VPVguid() As String


        Get
            Return mVPVguid
        End Get
        Set(ByVal value As String)
            mVPVguid = value
        End Set
    End Property
    ''' <summary>
    ''' Stores a full DateTime. The queries above only put the date part into their literals (short
    ''' date or MM/dd/yyyy), so a time component plays no part in matching rows.
    ''' </summary>
    Public Property VPVdatum() As Date


        Get
            Return mVPVdatum
        End Get
        Set(ByVal value As Date)
            mVPVdatum = value
        End Set
    End Property
    Public Property VPVwert() As Decimal


        Get
            Return mVPVwert
        End Get
        Set(ByVal value As Decimal)
            mVPVwert = value
        End Set
    End Property


End Class
