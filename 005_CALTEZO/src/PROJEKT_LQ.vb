' Maps one row of table PROJEKT_LQ, keyed by project number and the running number PQlfd, to an
' object whose private fields are exposed through plain properties. It reads and writes such rows
' over the shared OleDb connection syKonstanten.gCnn. Each write method builds a SQL string from
' property values or parameters and hands the command to syFunktionen.OleCommand, returning False
' when that call reports failure. The two Read overloads fetch one row, either by key or by
' project and quarter date, and fill a new object through syFunktionen.CheckDBNull; they return
' Nothing when no row matches. Each database method jumps on error to a Fehler label that shows a
' message box and returns False or Nothing instead of throwing, so callers learn of failure only
' from the return value.
Imports GCON
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' One instance carries the values of a single row. The database methods are instance methods, but
''' they work on the object passed in or on their parameters, never on the calling instance's own
''' fields, so even a blank instance can serve as the caller.
''' </summary>
Public Class PROJEKT_LQ
    '************************************************************
    '*** Klasse für Tabelle PROJEKT_LQ
    '************************************************************

    Private mPQprojektnr As Long
    Private mPQlfd As Long
    ''' <summary>
    ''' Quarter date; the second Read overload compares this column with the short date string of
    ''' its parameter.
    ''' </summary>
    Private mPQquartal As Date
    Private mPQbtvg As Decimal
    ''' <summary>
    ''' Update_PROJEKT_LQ_plan zeroes mPQplaneinnproz and mPQplankostproz only when nManuell is
    ''' False and leaves them alone when it is True.
    ''' </summary>
    Private mPQplaneinnproz As Decimal
    Private mPQplaneinn As Decimal
    Private mPQplankostproz As Decimal
    Private mPQplankost As Decimal
    ''' <summary>
    ''' Written by Insert and Update_PROJEKT_LQ but never reset by Update_PROJEKT_LQ_plan in either
    ''' branch.
    ''' </summary>
    Private mPQplankostManuell As Decimal
    Private mPQistverkauft As Decimal
    Private mPQisteinnproz As Decimal
    Private mPQisteinn As Decimal
    Private mPQistkostproz As Decimal
    Private mPQistkost As Decimal
    ''' <summary>
    ''' Unit counts held as Long rather than Decimal, and read through CheckDBNull with the same AZ
    ''' type as the key columns.
    ''' </summary>
    Private mPQplanEH As Long
    Private mPQistEH As Long

    ''' <summary>
    ''' Deletes the row whose PQprojektnr and PQlfd equal those of the passed object; all other
    ''' properties of that object are ignored.
    ''' </summary>
    Public Function Delete_PROJEKT_LQ(ByVal mPROJEKT_LQ As PROJEKT_LQ) As Boolean

        '************************************************************
        '*** Projekt_LQ löschen
        '************************************************************

        On Error GoTo Fehler
        Dim cmd As System.Data.OleDb.OleDbCommand

        Dim mySql As String
        ' The Long key values are concatenated without quotes, so for project 42 and PQlfd 3 the
        ' statement ends with WHERE PQprojektnr = 42 AND PQlfd = 3.
        mySql = "DELETE FROM PROJEKT_LQ WHERE PQprojektnr = " & mPROJEKT_LQ.PQprojektnr & " AND PQlfd = " & mPROJEKT_LQ.PQlfd

        cmd = New System.Data.OleDb.OleDbCommand(mySql, syKonstanten.gCnn)

        ' OleCommand receives the table name along with the command; a False result goes straight
        ' back to the caller with no message shown here.
        If syFunktionen.OleCommand(cmd, "PROJEKT_LQ") = False Then Return False
        Return True

' Reached through On Error for any runtime error above; the error is shown to the user and not
' rethrown.
Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_PROJEKT_LQ")
        Return False

    End Function


    ''' <summary>
    ''' Overwrites every column of the row identified by the passed object's PQprojektnr and PQlfd
    ''' with that object's values. A caller that wants to change one column must first Read the row,
    ''' change the property and pass the filled object back, or the other columns are overwritten
    ''' with whatever the object holds.
    ''' </summary>
    Public Function Update_PROJEKT_LQ(ByVal mPROJEKT_LQ As PROJEKT_LQ) As Boolean

        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim mySql As String
        Dim myPROJEKT_LQ As New PROJEKT_LQ


        On Error GoTo Fehler

        Replace_Az(mPROJEKT_LQ)

        ' Each value is wrapped in gAZ on both sides. Decimal and EH values go through StrFld
        ' first, while the key numbers and the quarter Date are concatenated directly, so
        ' PQquartal receives the Date's default string conversion. The key columns are set to the
        ' same values the WHERE clause matches, so the key does not change.
        mySql = "UPDATE PROJEKT_LQ" & _
                            " set PQlfd = " & gAZ & mPROJEKT_LQ.PQlfd & gAZ & ", PQprojektnr = " & gAZ & mPROJEKT_LQ.PQprojektnr & gAZ & ", PQquartal = " & gAZ & mPROJEKT_LQ.PQquartal & gAZ & ", PQbtvg = " & gAZ & StrFld(mPROJEKT_LQ.PQbtvg) & gAZ & ", PQplaneinnproz = " & gAZ & StrFld(mPROJEKT_LQ.PQplaneinnproz) & gAZ & ", PQplaneinn = " & gAZ & StrFld(mPROJEKT_LQ.PQplaneinn) & gAZ & ", PQplankostproz = " & gAZ & StrFld(mPROJEKT_LQ.PQplankostproz) & gAZ & ", PQplankost = " & gAZ & StrFld(mPROJEKT_LQ.PQplankost) & gAZ & ", PQplankostManuell = " & gAZ & StrFld(mPROJEKT_LQ.PQplankostManuell) & gAZ & ", PQistverkauft = " & gAZ & StrFld(mPROJEKT_LQ.PQistverkauft) & gAZ & ", PQisteinnproz = " & gAZ & StrFld(mPROJEKT_LQ.PQisteinnproz) & gAZ & ", PQisteinn = " & gAZ & StrFld(mPROJEKT_LQ.PQisteinn) & gAZ & ", PQistkostproz = " & gAZ & StrFld(mPROJEKT_LQ.PQistkostproz) & gAZ & ", PQistkost = " & gAZ & StrFld(mPROJEKT_LQ.PQistkost) & gAZ & ", PQplanEH = " & gAZ & StrFld(mPROJEKT_LQ.PQplanEH) & gAZ & ", PQistEH = " & gAZ & StrFld(mPROJEKT_LQ.PQistEH) & gAZ & " " & _
                " WHERE PQprojektnr = " & mPROJEKT_LQ.mPQprojektnr & " AND PQlfd = " & mPROJEKT_LQ.PQlfd

        cmd = New System.Data.OleDb.OleDbCommand(mySql, syKonstanten.gCnn)

        ' Success is taken purely from OleCommand's result; no row count is checked here.
        If syFunktionen.OleCommand(cmd, "PROJEKT_LQ") = False Then Return False

        Return True


Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update PROJEKT_LQ")
        Return False

    End Function

    ''' <summary>
    ''' Resets values for every quarter row of one project at once, because the WHERE clause filters
    ''' only on PQprojektnr. Neither branch touches PQbtvg, PQplankostManuell, PQplanEH or
    ''' PQquartal, so those survive the reset.
    ''' </summary>
    Public Function Update_PROJEKT_LQ_plan(ByVal mProjektnr As Long, ByVal nManuell As Boolean) As Boolean

        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim mySql As String
        Dim myPROJEKT_LQ As New PROJEKT_LQ


        On Error GoTo Fehler

        ' With nManuell False, the plan percentages PQplaneinnproz and PQplankostproz are zeroed
        ' as well; with True they are kept. For example, a row with PQplankostproz 25 and
        ' PQplankost 5000 ends as 0 and 0 when nManuell is False, and as 25 and 0 when it is True.
        If nManuell = False Then
            mySql = "UPDATE PROJEKT_LQ set PQplaneinn=0, PQplaneinnproz=0, PQplankost=0, PQplankostproz=0, PQistverkauft=0, PQisteinn=0, PQisteinnproz=0, PQistkost=0, PQistkostproz=0, PQistEH=0" & _
                    " WHERE PQprojektnr = " & mProjektnr
        Else
            mySql = "UPDATE PROJEKT_LQ set PQplaneinn=0, PQplankost=0, PQistverkauft=0, PQisteinn=0, PQisteinnproz=0, PQistkost=0, PQistkostproz=0, PQistEH=0" & _
        " WHERE PQprojektnr = " & mProjektnr
        End If


        cmd = New System.Data.OleDb.OleDbCommand(mySql, syKonstanten.gCnn)

        If syFunktionen.OleCommand(cmd, "PROJEKT_LQ") = False Then Return False

        Return True


Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update PROJEKT_LQ")
        Return False

    End Function


    ''' <summary>
    ''' Writes the passed object as a new row with all sixteen columns; the PQprojektnr and PQlfd
    ''' pair must not exist yet.
    ''' </summary>
    Public Function Insert_PROJEKT_LQ(ByVal mPROJEKT_LQ As PROJEKT_LQ) As Boolean
        '------------------------------
        ' Speichern des mPROJEKT_LQ in DB
        '------------------------------


        On Error GoTo Fehler

        Replace_Az(mPROJEKT_LQ)

        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim mySql As String

        ' The value order must match the column list exactly. Adding a column means inserting both
        ' its name and a gAZ-wrapped value at the same position, and extending Update_PROJEKT_LQ
        ' and both Read overloads to match.
        mySql = "INSERT INTO PROJEKT_LQ (PQprojektnr, PQlfd, PQquartal, PQbtvg, PQplaneinnproz, PQplaneinn, PQplankostproz, PQplankost, PQplankostManuell,PQistverkauft, PQisteinnproz, PQisteinn, PQistkostproz, PQistkost, PQplanEH, PQistEH) VALUES (" & gAZ & mPROJEKT_LQ.PQprojektnr & gAZ & ", " & gAZ & mPROJEKT_LQ.PQlfd & gAZ & ", " & gAZ & mPROJEKT_LQ.PQquartal & gAZ & ", " & gAZ & StrFld(mPROJEKT_LQ.PQbtvg) & gAZ & ", " & gAZ & StrFld(mPROJEKT_LQ.PQplaneinnproz) & gAZ & ", " & gAZ & StrFld(mPROJEKT_LQ.PQplaneinn) & gAZ & ", " & gAZ & StrFld(mPROJEKT_LQ.PQplankostproz) & gAZ & ", " & gAZ & StrFld(mPROJEKT_LQ.PQplankost) & gAZ & ", " & gAZ & StrFld(mPROJEKT_LQ.PQplankostManuell) & gAZ & ", " & gAZ & StrFld(mPROJEKT_LQ.PQistverkauft) & gAZ & ", " & gAZ & StrFld(mPROJEKT_LQ.PQisteinnproz) & gAZ & ", " & gAZ & StrFld(mPROJEKT_LQ.PQisteinn) & gAZ & ", " & gAZ & StrFld(mPROJEKT_LQ.PQistkostproz) & gAZ & ", " & gAZ & StrFld(mPROJEKT_LQ.PQistkost) & gAZ & ", " & gAZ & StrFld(mPROJEKT_LQ.PQplanEH) & gAZ & ", " & gAZ & StrFld(mPROJEKT_LQ.PQistEH) & gAZ & ")"

        cmd = New System.Data.OleDb.OleDbCommand(mySql, syKonstanten.gCnn)
        If syFunktionen.OleCommand(cmd, "PROJEKT_LQ") = False Then Return False
        Return True


Fehler:
        ' DupKeyError inspects the error text to tell a duplicate key from other failures, so a
        ' second insert with the same PQprojektnr and PQlfd gets its own message. Both paths
        ' return False.
        If syFunktionen.DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert PROJEKT_LQ")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert PROJEKT_LQ")
            Return False
        End If

    End Function


    ''' <summary>
    ''' Returns a new object filled from the row with the given key, or Nothing when no row matches
    ''' or an error occurs. Callers must test for Nothing, and they can tell a missing row from a
    ''' failure only by the message box the error path shows.
    ''' </summary>
    Public Function Read_PROJEKT_LQ(ByVal nPQprojektnr As Long, ByVal nPQlfd As Long) As PROJEKT_LQ
        '------------------------------
        ' Liest Stammdaten Projekt_LQ
        '------------------------------

        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim myOleDbReader As System.Data.OleDb.OleDbDataReader
        Dim mySql As String
        Dim myPROJEKT_LQ As New PROJEKT_LQ

        On Error GoTo Fehler

        mySql = "SELECT * FROM PROJEKT_LQ WHERE PQprojektnr = " & nPQprojektnr & " AND PQlfd = " & nPQlfd

        cmd = New System.Data.OleDb.OleDbCommand(mySql, syKonstanten.gCnn)
        myOleDbReader = cmd.ExecuteReader()
        ' The result of Read is not checked; HasRows decides instead, and only the first row is
        ' copied.
        myOleDbReader.Read()

        If myOleDbReader.HasRows Then

            ' CheckDBNull receives the raw column value and an enumObjectType, and its result is
            ' assigned to typed properties. It must therefore yield something convertible to the
            ' Long, Date or Decimal each property expects.
            myPROJEKT_LQ.PQlfd = syFunktionen.CheckDBNull(myOleDbReader.Item("PQlfd"), syKonstanten.enumObjectType.AZ)
            myPROJEKT_LQ.PQprojektnr = syFunktionen.CheckDBNull(myOleDbReader.Item("PQprojektnr"), syKonstanten.enumObjectType.AZ)
            myPROJEKT_LQ.PQquartal = syFunktionen.CheckDBNull(myOleDbReader.Item("PQquartal"), syKonstanten.enumObjectType.DT)
            myPROJEKT_LQ.PQbtvg = syFunktionen.CheckDBNull(myOleDbReader.Item("PQbtvg"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQplaneinnproz = syFunktionen.CheckDBNull(myOleDbReader.Item("PQplaneinnproz"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQplaneinn = syFunktionen.CheckDBNull(myOleDbReader.Item("PQplaneinn"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQplankostproz = syFunktionen.CheckDBNull(myOleDbReader.Item("PQplankostproz"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQplankost = syFunktionen.CheckDBNull(myOleDbReader.Item("PQplankost"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQplankostManuell = syFunktionen.CheckDBNull(myOleDbReader.Item("PQplankostManuell"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQistverkauft = syFunktionen.CheckDBNull(myOleDbReader.Item("PQistverkauft"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQisteinnproz = syFunktionen.CheckDBNull(myOleDbReader.Item("PQisteinnproz"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQisteinn = syFunktionen.CheckDBNull(myOleDbReader.Item("PQisteinn"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQistkostproz = syFunktionen.CheckDBNull(myOleDbReader.Item("PQistkostproz"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQistkost = syFunktionen.CheckDBNull(myOleDbReader.Item("PQistkost"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQplanEH = syFunktionen.CheckDBNull(myOleDbReader.Item("PQplanEH"), syKonstanten.enumObjectType.AZ)
            myPROJEKT_LQ.PQistEH = syFunktionen.CheckDBNull(myOleDbReader.Item("PQistEH"), syKonstanten.enumObjectType.AZ)

        Else
            ' Es wurde nichts gefunden
            myPROJEKT_LQ = Nothing
        End If
        ' Closing the reader before returning frees gCnn for the next command. On the error path,
        ' the Fehler block closes it instead if it is still open.
        myOleDbReader.Close()

        Return myPROJEKT_LQ

Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_PROJEKT_LQ")
        If Not myOleDbReader Is Nothing AndAlso Not myOleDbReader.IsClosed Then myOleDbReader.Close()
        Return Nothing

    End Function

    ''' <summary>
    ''' Works like the key overload but selects by project and quarter date. If several rows of the
    ''' project share that quarter, only the first one returned is used, and its PQlfd shows which
    ''' row it was.
    ''' </summary>
    Public Function Read_PROJEKT_LQ(ByVal nPQprojektnr As Long, ByVal nPQquartal As Date) As PROJEKT_LQ
        '------------------------------
        ' Liest Stammdaten Projekt_LQ
        '------------------------------

        Dim cmd As System.Data.OleDb.OleDbCommand
        Dim myOleDbReader As System.Data.OleDb.OleDbDataReader
        Dim mySql As String
        Dim myPROJEKT_LQ As New PROJEKT_LQ

        On Error GoTo Fehler

        ' The date is sent as a quoted ToShortDateString text, whose format follows the current
        ' culture, so the database must read that text as the date stored in PQquartal for the row
        ' to match.
        mySql = "SELECT * FROM PROJEKT_LQ WHERE PQprojektnr = " & nPQprojektnr & " AND PQquartal = '" & nPQquartal.ToShortDateString & "'"

        cmd = New System.Data.OleDb.OleDbCommand(mySql, syKonstanten.gCnn)
        myOleDbReader = cmd.ExecuteReader()
        myOleDbReader.Read()

        ' Nothing is returned both here for a missing row and in Fehler after an error.
        If myOleDbReader.HasRows Then

            myPROJEKT_LQ.PQlfd = syFunktionen.CheckDBNull(myOleDbReader.Item("PQlfd"), syKonstanten.enumObjectType.AZ)
            myPROJEKT_LQ.PQprojektnr = syFunktionen.CheckDBNull(myOleDbReader.Item("PQprojektnr"), syKonstanten.enumObjectType.AZ)
            myPROJEKT_LQ.PQquartal = syFunktionen.CheckDBNull(myOleDbReader.Item("PQquartal"), syKonstanten.enumObjectType.DT)
            myPROJEKT_LQ.PQbtvg = syFunktionen.CheckDBNull(myOleDbReader.Item("PQbtvg"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQplaneinnproz = syFunktionen.CheckDBNull(myOleDbReader.Item("PQplaneinnproz"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQplaneinn = syFunktionen.CheckDBNull(myOleDbReader.Item("PQplaneinn"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQplankostproz = syFunktionen.CheckDBNull(myOleDbReader.Item("PQplankostproz"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQplankost = syFunktionen.CheckDBNull(myOleDbReader.Item("PQplankost"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQplankostManuell = syFunktionen.CheckDBNull(myOleDbReader.Item("PQplankostManuell"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQistverkauft = syFunktionen.CheckDBNull(myOleDbReader.Item("PQistverkauft"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQisteinnproz = syFunktionen.CheckDBNull(myOleDbReader.Item("PQisteinnproz"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQisteinn = syFunktionen.CheckDBNull(myOleDbReader.Item("PQisteinn"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQistkostproz = syFunktionen.CheckDBNull(myOleDbReader.Item("PQistkostproz"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQistkost = syFunktionen.CheckDBNull(myOleDbReader.Item("PQistkost"), syKonstanten.enumObjectType.WHR)
            myPROJEKT_LQ.PQplanEH = syFunktionen.CheckDBNull(myOleDbReader.Item("PQplanEH"), syKonstanten.enumObjectType.AZ)
            myPROJEKT_LQ.PQistEH = syFunktionen.CheckDBNull(myOleDbReader.Item("PQistEH"), syKonstanten.enumObjectType.AZ)

        Else
            ' Es wurde nichts gefunden
            myPROJEKT_LQ = Nothing
        End If
        myOleDbReader.Close()

        Return myPROJEKT_LQ

Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_PROJEKT_LQ")
        If Not myOleDbReader Is Nothing AndAlso Not myOleDbReader.IsClosed Then myOleDbReader.Close()
        Return Nothing

    End Function

    Private Function Replace_Az(ByVal mPROJEKT_LQ) As PROJEKT_LQ

        Return mPROJEKT_LQ

    End Function
#Region "Properties"


    ''' <summary>
    ''' Plain pass-through properties with no validation; ranges, keys and duplicates are checked
    ''' only by whatever the calling code and the database enforce.
    ''' </summary>
    Public Property PQprojektnr() As Long
        Get
            Return mPQprojektnr
        End Get
        Set(ByVal Value As Long)
            mPQprojektnr = Value
        End Set
    End Property


    Public Property PQlfd() As Long
        Get
            Return mPQlfd
        End Get
        Set(ByVal Value As Long)
            mPQlfd = Value
        End Set
    End Property


    Public Property PQquartal() As Date
        Get
            Return mPQquartal
        End Get
        Set(ByVal Value As Date)
            mPQquartal = Value
        End Set
    End Property


    Public Property PQbtvg() As Decimal
        Get
            Return mPQbtvg
        End Get
        Set(ByVal Value As Decimal)
            mPQbtvg = Value
        End Set
    End Property


    Public Property PQplaneinnproz() As Decimal
        Get
            Return mPQplaneinnproz
        End Get
        Set(ByVal Value As Decimal)
            mPQplaneinnproz = Value
        End Set
    End Property


    Public Property PQplaneinn() As Decimal
        Get
            Return mPQplaneinn
        End Get
        Set(ByVal Value As Decimal)
            mPQplaneinn = Value
        End Set
    End Property


    Public Property PQplankostproz() As Decimal
        Get
            Return mPQplankostproz
        End Get
        Set(ByVal Value As Decimal)
            mPQplankostproz = Value
        End Set
    End Property


    Public Property PQplankost() As Decimal
        Get
            Return mPQplankost
        End Get
        Set(ByVal Value As Decimal)
            mPQplankost = Value
        End Set
    End Property


    ''' <summary>
    ''' Holds the value the Read overloads load from PQplankostManuell; no method here derives it
    ''' from the other plan fields.
    ''' </summary>
    Public Property PQplankostManuell() As Decimal
        Get
            Return mPQplankostManuell
        End Get
        Set(ByVal Value As Decimal)
            mPQplankostManuell = Value
        End Set
    End Property


    Public Property PQistverkauft() As Decimal
        Get
            Return mPQistverkauft
        End Get
        Set(ByVal Value As Decimal)
            mPQistverkauft = Value
        End Set
    End Property


    Public Property PQisteinnproz() As Decimal
        Get
            Return mPQisteinnproz
        End Get
        Set(ByVal Value As Decimal)
            mPQisteinnproz = Value
        End Set
    End Property


    Public Property PQisteinn() As Decimal
        Get
            Return mPQisteinn
        End Get
        Set(ByVal Value As Decimal)
            mPQisteinn = Value
        End Set
    End Property


    Public Property PQistkostproz() As Decimal
        Get
            Return mPQistkostproz
        End Get
        Set(ByVal Value As Decimal)
            mPQistkostproz = Value
        End Set
    End Property


    Public Property PQistkost() As Decimal
        Get
            Return mPQistkost
        End Get
        Set(ByVal Value As Decimal)
            mPQistkost = Value
        End Set
    End Property


    ''' <summary>
    ''' Kept by Update_PROJEKT_LQ_plan in both branches, unlike PQistEH.
    ''' </summary>
    Public Property PQplanEH() As Long
        Get
            Return mPQplanEH
        End Get
        Set(ByVal Value As Long)
            mPQplanEH = Value
        End Set
    End Property


    ''' <summary>
    ''' Zeroed by Update_PROJEKT_LQ_plan whatever the value of nManuell.
    ''' </summary>
    Public Property PQistEH() As Long
        Get
            Return mPQistEH
        End Get
        Set(ByVal Value As Long)
            mPQistEH = Value
        End Set
    End Property
#End Region


End Class
