Imports GCON
''' <summary>
''' Holds one position row of the KVERTRAG_POS table in memory and reads, inserts, updates and
''' deletes that row through the shared connection gCnn. Each SQL statement is built as text from
''' the property values. Any runtime error inside a database method ends in a message box rather
''' than an exception to the caller.
''' </summary>
Public Class KVERTRAG_POS

    ''' <summary>
    ''' KVPvertragsnr and KVPposnr together pick the row in every DELETE, UPDATE and SELECT built
    ''' here, so both must be set before any of those methods is called.
    ''' </summary>
    Private mKVPvertragsnr As Long        'PRIMARY KEY
    Private mKVPposnr As Long        'PRIMARY KEY


    'Positionstext
    Private mKVPpositionsart As String
    ''' <summary>
    ''' These text fields, together with meh, loek and the two user names, pass through Replace_Az
    ''' before Insert and the full Update, so they are written without double quotes.
    ''' </summary>
    Private mKVPtext As String
    Private mKVPzahlung As String

    Private mKVPanteilproz As Decimal

    ''' <summary>
    ''' Stored as Boolean but exposed as Integer through KVPmwstkz, so VB converts in both
    ''' directions: any nonzero Integer becomes True, and True reads back as -1.
    ''' </summary>
    Private mKVPmwstkz As Boolean
    Private mKVPmwstproz As Decimal
    ''' <summary>
    ''' Net, VAT and gross amounts are stored exactly as the caller sets them; no method in this
    ''' class derives one from the others or checks that they agree.
    ''' </summary>
    Private mKVPnetto As Decimal
    Private mKVPmwst As Decimal
    Private mKVPbrutto As Decimal

    ''' <summary>
    ''' An unset Date field keeps the VB default date and is still concatenated into INSERT and
    ''' UPDATE text like any other date.
    ''' </summary>
    Private mKVPangefordert As Date
    ''' <summary>
    ''' These Long references are read back through CheckDBNull with StrType, so the database value
    ''' arrives as text and is then converted to Long by implicit conversion.
    ''' </summary>
    Private mKVParechnungsnr As Long
    Private mKVParechnungspos As Long
    Private mKVPfaellig As Date
    Private mKVPzahlungerwartet As Date
    Private mKVPdatbezahlt As Date
    Private mKVPirechnungsnr As Long
    Private mKVPirechnungspos As Long

    ''' <summary>
    ''' Quantity and price are written with StrFld like the other Decimal amounts, while the unit
    ''' text in mKVPmeh is written as plain text.
    ''' </summary>
    Private mKVPmenge As Decimal
    Private mKVPmeh As String
    Private mKVPpreis As Decimal
    Private mKVPmrechnungsnr As Long

    'Konditionen für Änderungsvertrag
    Private mKVPaufZA As Boolean

    Private mKVPeinbehalt As Decimal        'Hälftiger Einbehalt bei Gewährleistung.

    'Übernahmemodul
    Private mKVPmmxls As Long

    'Jahr in Statistikzeile
    Private mKVPjahr As Long

    'Texterkennungsziffer
    Private mKVPthz As Long

    ''' <summary>
    ''' Insert and the full Update store either "*" or a single space here, because any value other
    ''' than "*" is overwritten with " " before the SQL is built.
    ''' </summary>
    Private mKVPloek As String
    ''' <summary>
    ''' Serves as the row's change stamp: the full Update passes the stored value and the caller's
    ''' value to CheckAEDA, and then writes Now() as the new stamp.
    ''' </summary>
    Private mKVPaeda As Date
    Private mKVPaeuser As String
    Private mKVPerda As Date
    Private mKVPeruser As String

    ''' <summary>
    ''' These four _CTP values are not read or written by any SQL in this class, so they exist only
    ''' in memory and are lost when a row is read back.
    ''' </summary>
    Private m_CTPsort As Long
    Private m_CTPtxt1 As String
    Private m_CTPtxt2 As String
    Private m_CTPtxt3 As String

    ''' <summary>
    ''' Deletes the row that matches the object's key pair and returns True once OleCommand reports
    ''' success.
    ''' </summary>
    Public Shadows Function Delete_KVERTRAG_POS(ByVal mKVERTRAG_POS As CALTEZO.KVERTRAG_POS) As Boolean
        ' Any runtime error from here on jumps to the label below, shows the error number and
        ' text, and returns False.
        On Error GoTo Error_Delete_KVERTRAG_POS
        'MMXLS
        If mKVERTRAG_POS.KVPmmxls > 0 Then
            Call A_BO.syStore_löschen(mKVERTRAG_POS.KVPmmxls)
        End If

        Dim mCmd As System.Data.OleDb.OleDbCommand
        Dim sqlStr As String
        sqlStr = "DELETE FROM KVERTRAG_POS " & _
                 "WHERE KVPvertragsnr = " & mKVERTRAG_POS.KVPvertragsnr & " AND KVPposnr = " & mKVERTRAG_POS.KVPposnr
        mCmd = New System.Data.OleDb.OleDbCommand(sqlStr, gCnn)
        ' OleCommand reports failure as False, and this method passes that result straight to the
        ' caller without showing its own message.
        If Not GCON.syFunktionen.OleCommand(mCmd, "KVERTRAG_POS") Then Return False

        Return True

' Execution reaches this label only through On Error, because every normal path above has already
' returned.
Error_Delete_KVERTRAG_POS:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Delete_KVERTRAG_POS")
        Return False
    End Function


    ''' <summary>
    ''' Writes every column of the row from the given object, but only after the stored change stamp
    ''' has been checked against the caller's copy.
    ''' </summary>
    Public Shadows Function Update_KVERTRAG_POS(ByVal mKVERTRAG_POS As CALTEZO.KVERTRAG_POS) As Boolean
        Dim mCmd As System.Data.OleDb.OleDbCommand, sqlStr As String
        Dim mOldKVERTRAG_POS As KVERTRAG_POS = New KVERTRAG_POS()
        On Error GoTo Error_Update_KVERTRAG_POS

        ' Reads the current database row with the same key pair. If no row exists, Read returns
        ' Nothing, the field access on the next line raises an error, and the handler returns
        ' False.
        mOldKVERTRAG_POS = mOldKVERTRAG_POS.Read_KVERTRAG_POS(mKVERTRAG_POS.KVPvertragsnr, mKVERTRAG_POS.KVPposnr)
        ' The update stops with False when CheckAEDA rejects the pair of stored and supplied
        ' KVPaeda values. This is how a copy that is older than the stored row is kept from
        ' overwriting it.
        If Not CheckAEDA(mOldKVERTRAG_POS.mKVPaeda, mKVERTRAG_POS.KVPaeda) Then Return False

        ' Normalises the deletion mark: "*" stays as it is, and anything else, including Nothing
        ' or "x", becomes a single space.
        If mKVERTRAG_POS.KVPloek <> "*" Then
            mKVERTRAG_POS.KVPloek = " "
        End If

        ' Replace_Az changes the caller's own object, so its text properties have their double
        ' quotes replaced even if the update later fails.
        Call Replace_Az(mKVERTRAG_POS)

        ' The SET list repeats the key columns with the same values as the WHERE clause, so the
        ' key cannot be changed here. KVPaeda and KVPaeuser take Now() and gWinUser, while KVPerda
        ' and KVPeruser are written back from the object. The two Integer flags are written
        ' without gAZ delimiters, as -1 or 0.
        sqlStr = "UPDATE KVERTRAG_POS set " & _
                    "KVPvertragsnr = " & gAZ & mKVERTRAG_POS.KVPvertragsnr & gAZ & ", " & _
                    "KVPposnr = " & gAZ & mKVERTRAG_POS.KVPposnr & gAZ & ", " & _
                    "KVPpositionsart = " & gAZ & mKVERTRAG_POS.KVPpositionsart & gAZ & ", " & _
                    "KVPtext = " & gAZ & mKVERTRAG_POS.KVPtext & gAZ & ", " & _
                    "KVPzahlung = " & gAZ & mKVERTRAG_POS.KVPzahlung & gAZ & ", " & _
                    "KVPanteilproz = " & gAZ & StrFld(mKVERTRAG_POS.KVPanteilproz) & gAZ & ", " & _
                    "KVPmwstkz = " & mKVERTRAG_POS.KVPmwstkz & ", " & _
                    "KVPmwstproz = " & gAZ & StrFld(mKVERTRAG_POS.KVPmwstproz) & gAZ & ", " & _
                    "KVPnetto = " & gAZ & StrFld(mKVERTRAG_POS.KVPnetto) & gAZ & ", " & _
                    "KVPmwst = " & gAZ & StrFld(mKVERTRAG_POS.KVPmwst) & gAZ & ", " & _
                    "KVPbrutto = " & gAZ & StrFld(mKVERTRAG_POS.KVPbrutto) & gAZ & ", " & _
                    "KVPangefordert = " & gAZ & mKVERTRAG_POS.KVPangefordert & gAZ & ", " & _
                    "KVParechnungsnr = " & gAZ & mKVERTRAG_POS.KVParechnungsnr & gAZ & ", " & _
                    "KVParechnungspos = " & gAZ & mKVERTRAG_POS.KVParechnungspos & gAZ & ", " & _
                    "KVPfaellig = " & gAZ & mKVERTRAG_POS.KVPfaellig & gAZ & ", " & _
                    "KVPzahlungerwartet = " & gAZ & mKVERTRAG_POS.KVPzahlungerwartet & gAZ & ", " & _
                    "KVPdatbezahlt = " & gAZ & mKVERTRAG_POS.KVPdatbezahlt & gAZ & ", " & _
                    "KVPirechnungsnr = " & gAZ & mKVERTRAG_POS.KVPirechnungsnr & gAZ & ", " & _
                    "KVPirechnungspos = " & gAZ & mKVERTRAG_POS.KVPirechnungspos & gAZ & ", " & _
                    "KVPmenge = " & gAZ & StrFld(mKVERTRAG_POS.KVPmenge) & gAZ & ", " & _
                    "KVPmeh = " & gAZ & mKVERTRAG_POS.KVPmeh & gAZ & ", " & _
                    "KVPpreis = " & gAZ & StrFld(mKVERTRAG_POS.KVPpreis) & gAZ & ", " & _
                    "KVPmrechnungsnr = " & gAZ & mKVERTRAG_POS.KVPmrechnungsnr & gAZ & ", " & _
                    "KVPaufZA = " & mKVERTRAG_POS.KVPaufZA & ", " & _
                    "KVPeinbehalt = " & gAZ & StrFld(mKVERTRAG_POS.KVPeinbehalt) & gAZ & ", " & _
                    "KVPmmxls = " & gAZ & mKVERTRAG_POS.KVPmmxls & gAZ & ", " & _
                    "KVPjahr = " & gAZ & mKVERTRAG_POS.KVPjahr & gAZ & ", " & _
                    "KVPthz = " & gAZ & mKVERTRAG_POS.KVPthz & gAZ & ", " & _
                    "KVPloek = " & gAZ & mKVERTRAG_POS.KVPloek & gAZ & ", " & _
                    "KVPaeda = " & gAZ & Now() & gAZ & ", " & _
                    "KVPaeuser = " & gAZ & gWinUser & gAZ & ", " & _
                    "KVPerda = " & gAZ & mKVERTRAG_POS.KVPerda & gAZ & ", " & _
                    "KVPeruser = " & gAZ & mKVERTRAG_POS.KVPeruser & gAZ & " " & _
                 " WHERE KVPvertragsnr = " & mKVERTRAG_POS.KVPvertragsnr & _
                 " AND KVPposnr = " & mKVERTRAG_POS.KVPposnr

        ' The finished statement text runs on the shared connection gCnn; no parameters are
        ' attached to the command.
        mCmd = New System.Data.OleDb.OleDbCommand(sqlStr, gCnn)
        If Not GCON.syFunktionen.OleCommand(mCmd, "KVERTRAG_POS") Then Return False

        Return True        ' Bei Success den Return Wert setzen!

Error_Update_KVERTRAG_POS:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Update KVERTRAG_POS")
        Return False
    End Function

    ''' <summary>
    ''' Rewrites only the percentage, VAT and amount columns and the KVPaufZA flag. Unlike the full
    ''' Update, it does no change-stamp check, no Replace_Az and no audit stamping, so KVPaeda keeps
    ''' its old value.
    ''' </summary>
    Public Shadows Function Update_KVERTRAG_POS_werte(ByVal mKVERTRAG_POS As CALTEZO.KVERTRAG_POS) As Boolean
        Dim mCmd As System.Data.OleDb.OleDbCommand, sqlStr As String
        Dim mOldKVERTRAG_POS As KVERTRAG_POS = New KVERTRAG_POS()
        On Error GoTo Error_Update_KVERTRAG_POS

        ' KVPmwstkz passes through StrFld here, while the full Update concatenates it directly;
        ' KVPaufZA is concatenated directly in both.
        sqlStr = "UPDATE KVERTRAG_POS set " & _
                    "KVPanteilproz = " & gAZ & StrFld(mKVERTRAG_POS.KVPanteilproz) & gAZ & ", " & _
                    "KVPmwstkz = " & StrFld(mKVERTRAG_POS.KVPmwstkz) & ", " & _
                    "KVPmwstproz = " & gAZ & StrFld(mKVERTRAG_POS.KVPmwstproz) & gAZ & ", " & _
                    "KVPnetto = " & gAZ & StrFld(mKVERTRAG_POS.KVPnetto) & gAZ & ", " & _
                    "KVPmwst = " & gAZ & StrFld(mKVERTRAG_POS.KVPmwst) & gAZ & ", " & _
                    "KVPbrutto = " & gAZ & StrFld(mKVERTRAG_POS.KVPbrutto) & gAZ & ", " & _
                    "KVPaufZA = " & mKVERTRAG_POS.KVPaufZA & _
                " WHERE KVPvertragsnr = " & mKVERTRAG_POS.KVPvertragsnr & _
                 " AND KVPposnr = " & mKVERTRAG_POS.KVPposnr

        mCmd = New System.Data.OleDb.OleDbCommand(sqlStr, gCnn)
        If Not GCON.syFunktionen.OleCommand(mCmd, "KVERTRAG_POS") Then Return False

        Return True        ' Bei Success den Return Wert setzen!

Error_Update_KVERTRAG_POS:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Update KVERTRAG_POS_werte")
        Return False
    End Function

    ''' <summary>
    ''' Changes only KVPthz and the audit columns of one row, without the change-stamp check that
    ''' the full Update makes.
    ''' </summary>
    Public Shadows Function Update_KVERTRAG_POS_thz(ByVal mKVERTRAG_POS As CALTEZO.KVERTRAG_POS) As Boolean
        Dim mCmd As System.Data.OleDb.OleDbCommand, sqlStr As String
        Dim mOldKVERTRAG_POS As KVERTRAG_POS = New KVERTRAG_POS()
        On Error GoTo Error_Update_KVERTRAG_POS

        mOldKVERTRAG_POS = mOldKVERTRAG_POS.Read_KVERTRAG_POS(mKVERTRAG_POS.KVPvertragsnr, mKVERTRAG_POS.KVPposnr)

        ' Stamps KVPaeda with Now() and KVPaeuser with gWinUser, and writes KVPerda and KVPeruser
        ' back from the object, so those two must hold the values that were read earlier.
        sqlStr = "UPDATE KVERTRAG_POS set " & _
                    "KVPthz = " & gAZ & mKVERTRAG_POS.KVPthz & gAZ & ", " & _
                    "KVPaeda = " & gAZ & Now() & gAZ & ", " & _
                    "KVPaeuser = " & gAZ & gWinUser & gAZ & ", " & _
                    "KVPerda = " & gAZ & mKVERTRAG_POS.KVPerda & gAZ & ", " & _
                    "KVPeruser = " & gAZ & mKVERTRAG_POS.KVPeruser & gAZ & " " & _
                 " WHERE KVPvertragsnr = " & mKVERTRAG_POS.KVPvertragsnr & _
                 " AND KVPposnr = " & mKVERTRAG_POS.KVPposnr


        mCmd = New System.Data.OleDb.OleDbCommand(sqlStr, gCnn)
        If Not GCON.syFunktionen.OleCommand(mCmd, "KVERTRAG_POS") Then Return False

        Return True        ' Bei Success den Return Wert setzen!

Error_Update_KVERTRAG_POS:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Update KVERTRAG_POS_thz")
        Return False
    End Function

    ''' <summary>
    ''' Inserts the object as a new row, applies the same deletion-mark rule and quote replacement
    ''' as the full Update, and returns False on any failure.
    ''' </summary>
    Public Shadows Function Insert_KVERTRAG_POS(ByVal nKVERTRAG_POS As CALTEZO.KVERTRAG_POS) As Boolean
        On Error GoTo Error_Insert_KVERTRAG_POS

        ' Any value other than "*" is stored as a single space, so a new row carries either " " or
        ' "*" in KVPloek.
        If nKVERTRAG_POS.KVPloek <> "*" Then
            nKVERTRAG_POS.KVPloek = " "
        End If

        Call Replace_Az(nKVERTRAG_POS)

        Dim mCmd As System.Data.OleDb.OleDbCommand, sqlStr As String
        ' The column list and the VALUES list must stay in the same order. Their order differs
        ' from the Update SET list, because KVPirechnungsnr and KVPirechnungspos come before
        ' KVPdatbezahlt here. Both creation and change columns receive Now() and gWinUser, so the
        ' object's KVPerda and KVPeruser are ignored on insert.
        sqlStr = "INSERT INTO KVERTRAG_POS " & _
                 "(KVPvertragsnr, KVPposnr, KVPpositionsart, KVPtext, KVPzahlung, KVPanteilproz, " & _
                  "KVPmwstkz, KVPmwstproz, KVPnetto, KVPmwst, KVPbrutto, KVPangefordert, KVParechnungsnr, " & _
                  "KVParechnungspos, KVPfaellig, KVPzahlungerwartet, KVPirechnungsnr, KVPirechnungspos, " & _
                  "KVPdatbezahlt, KVPmenge, KVPmeh, KVPpreis, KVPmrechnungsnr, KVPaufZA, KVPeinbehalt, " & _
                  "KVPmmxls, KVPjahr, KVPthz, KVPloek, KVPaeda, KVPaeuser, KVPerda, KVPeruser) " & _
                 "VALUES (" & _
                    gAZ & nKVERTRAG_POS.KVPvertragsnr & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPposnr & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPpositionsart & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPtext & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPzahlung & gAZ & ", " & _
                    gAZ & StrFld(nKVERTRAG_POS.KVPanteilproz) & gAZ & ", " & _
                    "" & nKVERTRAG_POS.KVPmwstkz & ", " & _
                    gAZ & StrFld(nKVERTRAG_POS.KVPmwstproz) & gAZ & ", " & _
                    gAZ & StrFld(nKVERTRAG_POS.KVPnetto) & gAZ & ", " & _
                    gAZ & StrFld(nKVERTRAG_POS.KVPmwst) & gAZ & ", " & _
                    gAZ & StrFld(nKVERTRAG_POS.KVPbrutto) & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPangefordert & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVParechnungsnr & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVParechnungspos & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPfaellig & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPzahlungerwartet & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPirechnungsnr & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPirechnungspos & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPdatbezahlt & gAZ & ", " & _
                    gAZ & StrFld(nKVERTRAG_POS.KVPmenge) & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPmeh & gAZ & ", " & _
                    gAZ & StrFld(nKVERTRAG_POS.KVPpreis) & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPmrechnungsnr & gAZ & ", " & _
                    "" & nKVERTRAG_POS.KVPaufZA & ", " & _
                    gAZ & StrFld(nKVERTRAG_POS.KVPeinbehalt) & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPmmxls & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPjahr & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPthz & gAZ & ", " & _
                    gAZ & nKVERTRAG_POS.KVPloek & gAZ & ", " & _
                    gAZ & Now() & gAZ & ", " & _
                    gAZ & gWinUser & gAZ & ", " & _
                    gAZ & Now() & gAZ & ", " & _
                    gAZ & gWinUser & gAZ & ")"


        ' Executes the insert on gCnn. A False result from OleCommand is returned without a
        ' message from this method.
        mCmd = New System.Data.OleDb.OleDbCommand(sqlStr, gCnn)
        If Not GCON.syFunktionen.OleCommand(mCmd, "KVERTRAG_POS") Then Return False

        Return True

Error_Insert_KVERTRAG_POS:
        ' Only errors raised inside this method reach this handler. DupKeyError decides, from the
        ' error text alone, whether the duplicate-key message or the generic message is shown;
        ' both cases return False.
        If GCON.syFunktionen.DupKeyError(Err.Description) = True Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Insert KVERTRAG_POS")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Insert KVERTRAG_POS")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads one row by its key pair into a new object and returns it, or returns Nothing when the
    ''' row does not exist or an error occurs, so callers cannot tell these two cases apart by the
    ''' result alone.
    ''' </summary>
    Public Shadows Function Read_KVERTRAG_POS(ByVal nKVPvertragsnr As Long, ByVal nKVPposnr As Long) As CALTEZO.KVERTRAG_POS
        Dim mCmd As System.Data.OleDb.OleDbCommand, mReader As System.Data.OleDb.OleDbDataReader
        Dim nKVERTRAG_POS As New KVERTRAG_POS, sqlStr As String
        On Error GoTo Error_Read_KVERTRAG_POS

        ' SELECT * means the columns are read below by name, so their order in the table does not
        ' matter, but every name used below must exist.
        sqlStr = "SELECT * FROM KVERTRAG_POS WHERE " & _
                  "KVPvertragsnr = " & nKVPvertragsnr & " AND " & _
                  "KVPposnr = " & nKVPposnr

        mCmd = New System.Data.OleDb.OleDbCommand(sqlStr, gCnn)
        ' Read() moves to the first row. Because the key pair selects at most one row, HasRows
        ' then decides between filling the object and returning Nothing.
        mReader = mCmd.ExecuteReader
        mReader.Read()

        If mReader.HasRows Then
            ' Long columns are read with StrType, and the value that CheckDBNull returns is
            ' converted implicitly to the Long property.
            nKVERTRAG_POS.KVPvertragsnr = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPvertragsnr"), enumObjectType.StrType)
            nKVERTRAG_POS.KVPposnr = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPposnr"), enumObjectType.StrType)
            ' Text columns use TrimStrType in CheckDBNull before they are assigned.
            nKVERTRAG_POS.KVPpositionsart = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPpositionsart"), enumObjectType.TrimStrType)
            nKVERTRAG_POS.KVPtext = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPtext"), enumObjectType.TrimStrType)
            nKVERTRAG_POS.KVPzahlung = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPzahlung"), enumObjectType.TrimStrType)
            ' Decimal columns such as percentages, amounts, quantity and price all go through
            ' CurType.
            nKVERTRAG_POS.KVPanteilproz = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPanteilproz"), enumObjectType.CurType)
            ' The Boolean flag column arrives through BoolType and is assigned to the Integer
            ' property, which stores it back in the Boolean field.
            nKVERTRAG_POS.KVPmwstkz = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPmwstkz"), enumObjectType.BoolType)
            nKVERTRAG_POS.KVPmwstproz = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPmwstproz"), enumObjectType.CurType)
            nKVERTRAG_POS.KVPnetto = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPnetto"), enumObjectType.CurType)
            nKVERTRAG_POS.KVPmwst = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPmwst"), enumObjectType.CurType)
            nKVERTRAG_POS.KVPbrutto = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPbrutto"), enumObjectType.CurType)
            ' Date columns go through DateType, including the audit dates KVPaeda and KVPerda that
            ' the full Update and the thz update depend on.
            nKVERTRAG_POS.KVPangefordert = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPangefordert"), enumObjectType.DateType)
            nKVERTRAG_POS.KVParechnungsnr = GCON.syFunktionen.CheckDBNull(mReader.Item("KVParechnungsnr"), enumObjectType.StrType)
            nKVERTRAG_POS.KVParechnungspos = GCON.syFunktionen.CheckDBNull(mReader.Item("KVParechnungspos"), enumObjectType.StrType)
            nKVERTRAG_POS.KVPfaellig = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPfaellig"), enumObjectType.DateType)
            nKVERTRAG_POS.KVPzahlungerwartet = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPzahlungerwartet"), enumObjectType.DateType)
            nKVERTRAG_POS.KVPirechnungsnr = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPirechnungsnr"), enumObjectType.StrType)
            nKVERTRAG_POS.KVPirechnungspos = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPirechnungspos"), enumObjectType.StrType)
            nKVERTRAG_POS.KVPdatbezahlt = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPdatbezahlt"), enumObjectType.DateType)
            nKVERTRAG_POS.KVPmenge = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPmenge"), enumObjectType.CurType)
            nKVERTRAG_POS.KVPmeh = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPmeh"), enumObjectType.TrimStrType)
            nKVERTRAG_POS.KVPpreis = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPpreis"), enumObjectType.CurType)
            nKVERTRAG_POS.KVPmrechnungsnr = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPmrechnungsnr"), enumObjectType.StrType)
            nKVERTRAG_POS.KVPaufZA = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPaufZA"), enumObjectType.BoolType)
            nKVERTRAG_POS.KVPeinbehalt = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPeinbehalt"), enumObjectType.CurType)
            nKVERTRAG_POS.KVPmmxls = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPmmxls"), enumObjectType.StrType)
            nKVERTRAG_POS.KVPjahr = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPjahr"), enumObjectType.StrType)
            nKVERTRAG_POS.KVPthz = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPthz"), enumObjectType.StrType)
            nKVERTRAG_POS.KVPloek = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPloek"), enumObjectType.TrimStrType)
            nKVERTRAG_POS.KVPaeda = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPaeda"), enumObjectType.DateType)
            nKVERTRAG_POS.KVPaeuser = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPaeuser"), enumObjectType.TrimStrType)
            nKVERTRAG_POS.KVPerda = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPerda"), enumObjectType.DateType)
            nKVERTRAG_POS.KVPeruser = GCON.syFunktionen.CheckDBNull(mReader.Item("KVPeruser"), enumObjectType.TrimStrType)
        Else
            ' No matching row: the object created above is dropped and Nothing is returned.
            nKVERTRAG_POS = Nothing
        End If
        ' The reader is closed before returning, so gCnn is free for the next command.
        mReader.Close()

        Return nKVERTRAG_POS

Error_Read_KVERTRAG_POS:
        ' An error during the read shows the error number and text, then returns Nothing like the
        ' not-found case.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Fehler in Read_KVERTRAG_POS")
        Return Nothing
    End Function

    ''' <summary>
    ''' Takes its argument As Object, so every property access here is late-bound and resolved at
    ''' run time. The object is changed in place, and its return value is not used by Insert or
    ''' Update.
    ''' </summary>
    Private Function Replace_Az(ByVal mKVERTRAG_POS As Object) As CALTEZO.KVERTRAG_POS
        ' Each listed text property has every double quote (Chr(34)) replaced by an apostrophe, so
        ' a text such as 2"x4" is stored as 2'x4'.
        mKVERTRAG_POS.KVPpositionsart = Replace(mKVERTRAG_POS.KVPpositionsart, Chr(34), "'")
        mKVERTRAG_POS.KVPtext = Replace(mKVERTRAG_POS.KVPtext, Chr(34), "'")
        mKVERTRAG_POS.KVPzahlung = Replace(mKVERTRAG_POS.KVPzahlung, Chr(34), "'")
        mKVERTRAG_POS.KVPmeh = Replace(mKVERTRAG_POS.KVPmeh, Chr(34), "'")
        mKVERTRAG_POS.KVPloek = Replace(mKVERTRAG_POS.KVPloek, Chr(34), "'")
        mKVERTRAG_POS.KVPaeuser = Replace(mKVERTRAG_POS.KVPaeuser, Chr(34), "'")
        mKVERTRAG_POS.KVPeruser = Replace(mKVERTRAG_POS.KVPeruser, Chr(34), "'")

        Return mKVERTRAG_POS
    End Function

    ''' <summary>
    ''' Part of the key: the delete, update and read methods all put it into their WHERE clause.
    ''' </summary>
    Public Shadows Property KVPvertragsnr() As Long
        Get
            KVPvertragsnr = mKVPvertragsnr
        End Get
        Set(ByVal Value As Long)
            mKVPvertragsnr = Value
        End Set
    End Property
    ''' <summary>
    ''' Second part of the key, used together with KVPvertragsnr in every WHERE clause.
    ''' </summary>
    Public Shadows Property KVPposnr() As Long
        Get
            KVPposnr = mKVPposnr
        End Get
        Set(ByVal Value As Long)
            mKVPposnr = Value
        End Set
    End Property

    Public Shadows Property KVPpositionsart() As String
        Get
            KVPpositionsart = mKVPpositionsart
        End Get
        Set(ByVal Value As String)
            mKVPpositionsart = Value
        End Set
    End Property
    Public Shadows Property KVPtext() As String
        Get
            KVPtext = mKVPtext
        End Get
        Set(ByVal Value As String)
            mKVPtext = Value
        End Set
    End Property

    Public Shadows Property KVPzahlung() As String
        Get
            KVPzahlung = mKVPzahlung
        End Get
        Set(ByVal Value As String)
            mKVPzahlung = Value
        End Set
    End Property

    Public Shadows Property KVPanteilproz() As Decimal
        Get
            KVPanteilproz = mKVPanteilproz
        End Get
        Set(ByVal Value As Decimal)
            mKVPanteilproz = Value
        End Set
    End Property

    ''' <summary>
    ''' Integer view of a Boolean field: setting 1 stores True and reading it back gives -1, and
    ''' setting 0 gives 0. That -1 or 0 is what the INSERT and UPDATE text contains.
    ''' </summary>
    Public Shadows Property KVPmwstkz() As Integer
        Get
            KVPmwstkz = mKVPmwstkz
        End Get
        Set(ByVal Value As Integer)
            mKVPmwstkz = Value
        End Set
    End Property
    Public Shadows Property KVPmwstproz() As Decimal
        Get
            KVPmwstproz = mKVPmwstproz
        End Get
        Set(ByVal Value As Decimal)
            mKVPmwstproz = Value
        End Set
    End Property
    ''' <summary>
    ''' No logic links net, VAT and gross; the caller must keep them consistent before saving.
    ''' </summary>
    Public Shadows Property KVPnetto() As Decimal
        Get
            KVPnetto = mKVPnetto
        End Get
        Set(ByVal Value As Decimal)
            mKVPnetto = Value
        End Set
    End Property
    Public Shadows Property KVPmwst() As Decimal
        Get
            KVPmwst = mKVPmwst
        End Get
        Set(ByVal Value As Decimal)
            mKVPmwst = Value
        End Set
    End Property
    Public Shadows Property KVPbrutto() As Decimal
        Get
            KVPbrutto = mKVPbrutto
        End Get
        Set(ByVal Value As Decimal)
            mKVPbrutto = Value
        End Set
    End Property

    Public Shadows Property KVPangefordert() As Date
        Get
            KVPangefordert = mKVPangefordert
        End Get
        Set(ByVal Value As Date)
            mKVPangefordert = Value
        End Set
    End Property
    Public Shadows Property KVParechnungsnr() As Long
        Get
            KVParechnungsnr = mKVParechnungsnr
        End Get
        Set(ByVal Value As Long)
            mKVParechnungsnr = Value
        End Set
    End Property
    Public Shadows Property KVParechnungspos() As Long
        Get
            KVParechnungspos = mKVParechnungspos
        End Get
        Set(ByVal Value As Long)
            mKVParechnungspos = Value
        End Set
    End Property
    Public Shadows Property KVPfaellig() As Date
        Get
            KVPfaellig = mKVPfaellig
        End Get
        Set(ByVal Value As Date)
            mKVPfaellig = Value
        End Set
    End Property
    Public Shadows Property KVPzahlungerwartet() As Date
        Get
            KVPzahlungerwartet = mKVPzahlungerwartet
        End Get
        Set(ByVal Value As Date)
            mKVPzahlungerwartet = Value
        End Set
    End Property
    Public Shadows Property KVPdatbezahlt() As Date
        Get
            KVPdatbezahlt = mKVPdatbezahlt
        End Get
        Set(ByVal Value As Date)
            mKVPdatbezahlt = Value
        End Set
    End Property
    Public Shadows Property KVPirechnungsnr() As Long
        Get
            KVPirechnungsnr = mKVPirechnungsnr
        End Get
        Set(ByVal Value As Long)
            mKVPirechnungsnr = Value
        End Set
    End Property
    Public Shadows Property KVPirechnungspos() As Long
        Get
            KVPirechnungspos = mKVPirechnungspos
        End Get
        Set(ByVal Value As Long)
            mKVPirechnungspos = Value
        End Set
    End Property
    Public Shadows Property KVPmenge() As Decimal
        Get
            KVPmenge = mKVPmenge
        End Get
        Set(ByVal Value As Decimal)
            mKVPmenge = Value
        End Set
    End Property
    Public Shadows Property KVPmeh() As String
        Get
            KVPmeh = mKVPmeh
        End Get
        Set(ByVal Value As String)
            mKVPmeh = Value
        End Set
    End Property
    Public Shadows Property KVPpreis() As Decimal
        Get
            KVPpreis = mKVPpreis
        End Get
        Set(ByVal Value As Decimal)
            mKVPpreis = Value
        End Set
    End Property
    Public Shadows Property KVPmrechnungsnr() As Long
        Get
            KVPmrechnungsnr = mKVPmrechnungsnr
        End Get
        Set(ByVal Value As Long)
            mKVPmrechnungsnr = Value
        End Set
    End Property
    ''' <summary>
    ''' Same Integer-over-Boolean conversion as KVPmwstkz: any nonzero value reads back as -1.
    ''' </summary>
    Public Shadows Property KVPaufZA() As Integer
        Get
            KVPaufZA = mKVPaufZA
        End Get
        Set(ByVal Value As Integer)
            mKVPaufZA = Value
        End Set
    End Property
    ''' <summary>
    ''' A value greater than 0 makes Delete_KVERTRAG_POS remove the linked store entry first.
    ''' </summary>
    Public Shadows Property KVPmmxls() As Long
        Get
            KVPmmxls = mKVPmmxls
        End Get
        Set(ByVal Value As Long)
            mKVPmmxls = Value
        End Set
    End Property
    Public Shadows Property KVPjahr() As Long
        Get
            KVPjahr = mKVPjahr
        End Get
        Set(ByVal Value As Long)
            mKVPjahr = Value
        End Set
    End Property
    ''' <summary>
    ''' The only data column, apart from the audit columns, that Update_KVERTRAG_POS_thz writes.
    ''' </summary>
    Public Shadows Property KVPthz() As Long
        Get
            KVPthz = mKVPthz
        End Get
        Set(ByVal Value As Long)
            mKVPthz = Value
        End Set
    End Property
    ''' <summary>
    ''' Insert and the full Update allow only "*" or " " to reach the database through this
    ''' property.
    ''' </summary>
    Public Shadows Property KVPloek() As String
        Get
            KVPloek = mKVPloek
        End Get
        Set(ByVal Value As String)
            mKVPloek = Value
        End Set
    End Property
    ''' <summary>
    ''' Must carry the value read from the database for the full Update to pass its CheckAEDA
    ''' comparison; the database side is then restamped with Now().
    ''' </summary>
    Public Shadows Property KVPaeda() As Date
        Get
            KVPaeda = mKVPaeda
        End Get
        Set(ByVal Value As Date)
            mKVPaeda = Value
        End Set
    End Property
    Public Shadows Property KVPaeuser() As String
        Get
            KVPaeuser = mKVPaeuser
        End Get
        Set(ByVal Value As String)
            mKVPaeuser = Value
        End Set
    End Property
    ''' <summary>
    ''' Ignored by Insert, which writes Now() instead, but written back unchanged by both the full
    ''' Update and the thz update.
    ''' </summary>
    Public Shadows Property KVPerda() As Date
        Get
            KVPerda = mKVPerda
        End Get
        Set(ByVal Value As Date)
            mKVPerda = Value
        End Set
    End Property
    Public Shadows Property KVPeruser() As String
        Get
            KVPeruser = mKVPeruser
        End Get
        Set(ByVal Value As String)
            mKVPeruser = Value
        End Set
    End Property
    Public Shadows Property KVPeinbehalt() As Decimal
        Get
            KVPeinbehalt = mKVPeinbehalt
        End Get
        Set(ByVal Value As Decimal)
            mKVPeinbehalt = Value
        End Set
    End Property
    ''' <summary>
    ''' These _CTP properties only hold values in memory; no method in this class stores or loads
    ''' them.
    ''' </summary>
    Public Shadows Property _CTPsort() As Long
        Get
            _CTPsort = m_CTPsort
        End Get
        Set(ByVal Value As Long)
            m_CTPsort = Value
        End Set

    End Property

    Public Shadows Property _CTPtxt1() As String
        Get
            _CTPtxt1 = m_CTPtxt1
        End Get
        Set(ByVal Value As String)
            m_CTPtxt1 = Value
        End Set

    End Property
    Public Shadows Property _CTPtxt2() As String
        Get
            _CTPtxt2 = m_CTPtxt2
        End Get
        Set(ByVal Value As String)
            m_CTPtxt2 = Value
        End Set

    End Property
    Public Shadows Property _CTPtxt3() As String
        Get
            _CTPtxt3 = m_CTPtxt3
        End Get
        Set(ByVal Value As String)
            m_CTPtxt3 = Value
        End Set

    End Property
End Class
