Imports GCON

Public Class DOK_TOPListe

    Private lstDOK_TOP As New SortedList

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds one SQL statement by concatenation: gSQLlimit goes right after SELECT and gSQLwhere
    ''' is appended after the FROM part, so gSQLwhere can carry WHERE and ORDER BY clauses. With
    ''' gCompress, TOPS and CODE_POS are joined so that rows can be filtered by CTPtxt3.
    ''' </summary>
    Public Sub Load_DOK_TOP_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, Optional ByVal gCompress As Boolean = False)
        Dim DokListCounter As Long
        Dim objDokument As DOK_TOP
        Dim objCmd As OleDb.OleDbCommand
        Dim objReader As OleDb.OleDbDataReader
        Dim sSQL As String
        ' Records each unit-number/store-id pair already accepted, so that only the first row for
        ' a pair is kept when the joins return repeats.
        Dim tmpList As New SortedList

        ' Cleared before the query, so each call replaces the earlier contents. After an error,
        ' the list keeps the rows that were added before the failure.
        lstDOK_TOP.Clear()
        On Error GoTo err_

        If gCompress = False Then
            sSQL = "SELECT " + gSQLlimit + " * FROM DOK_TOP INNER JOIN SYSTORE ON DOK_TOP.DTOstoreid = SYSTORE.STstoreid " + gSQLwhere
        Else
            ' The LEFT JOINs keep DOK_TOP rows that have no matching TOPS or CODE_POS row, and
            ' such rows return null in CTPtxt3.
            sSQL = "SELECT " + gSQLlimit + " DOK_TOP.*, SYSTORE.*, TOPS.TOPeinheitenart, CODE_POS.CTPtxt3  FROM (((DOK_TOP  INNER JOIN SYSTORE ON DOK_TOP.DTOstoreid = SYSTORE.STstoreid)  LEFT JOIN TOPS On DOK_TOP.DTOprojektnr = TOPS.TOPprojektnr And DOK_TOP.DTOeinheitennr = TOPS.TOPeinheitennr)  LEFT JOIN CODE_POS on CODE_POS.CTPindex = TOPS.TOPeinheitenart) " + gSQLwhere
        End If
        objCmd = New OleDb.OleDbCommand(sSQL, syKonstanten.gCnn)

        objReader = objCmd.ExecuteReader

        Do While objReader.Read

            ' The key is the unit number, an underscore and the store id, for example "A12_57". It
            ' uses the same format as the key added to tmpList further down.
            If tmpList.Contains(syFunktionen.CheckDBNull(objReader.Item("DTOeinheitennr"), syKonstanten.enumObjectType.FLEX_STR) & "_" & syFunktionen.CheckDBNull(objReader.Item("DTOstoreid"), syKonstanten.enumObjectType.FLEX_LNG).ToString) Then
                Continue Do
            End If
            If gCompress = True Then
                ' In compressed mode, only rows whose CTPtxt3 reads "1" are kept. This check runs
                ' after the duplicate check but before the pair is recorded, so a later row for
                ' the same pair can still be accepted.
                If syFunktionen.CheckDBNull(objReader.Item("CTPtxt3"), syKonstanten.enumObjectType.FLEX_STR) <> "1" Then
                    Continue Do
                End If
            End If
            ' The counter grows only for accepted rows, so the keys run without gaps from 1 to
            ' Count.
            DokListCounter = DokListCounter + 1
            objDokument = New DOK_TOP

            objDokument.DTOprojektnr = CLng(syFunktionen.CheckDBNull(objReader.Item("DTOprojektnr"), syKonstanten.enumObjectType.FLEX_LNG))
            objDokument.DTOeinheitennr = CStr(syFunktionen.CheckDBNull(objReader.Item("DTOeinheitennr"), syKonstanten.enumObjectType.FLEX_STR))
            objDokument.DTOstoreid = CLng(syFunktionen.CheckDBNull(objReader.Item("DTOstoreid"), syKonstanten.enumObjectType.FLEX_LNG))

            objDokument.DTOloek = CStr(syFunktionen.CheckDBNull(objReader.Item("DTOloek"), syKonstanten.enumObjectType.FLEX_STR))
            ' The change and creation audit fields are filled from the SYSTORE columns, not from
            ' DOK_TOP.
            objDokument.DTOaeda = CDate(syFunktionen.CheckDBNull(objReader.Item("STaeda"), syKonstanten.enumObjectType.FLEX_DAT))
            objDokument.DTOaeuser = CStr(syFunktionen.CheckDBNull(objReader.Item("STaeuser"), syKonstanten.enumObjectType.FLEX_STR))
            objDokument.DTOerda = CDate(syFunktionen.CheckDBNull(objReader.Item("STerda"), syKonstanten.enumObjectType.FLEX_DAT))
            objDokument.DTOeruser = CStr(syFunktionen.CheckDBNull(objReader.Item("STeruser"), syKonstanten.enumObjectType.FLEX_STR))

            objDokument._STtitel = CStr(syFunktionen.CheckDBNull(objReader.Item("STtitel"), syKonstanten.enumObjectType.FLEX_STR))
            objDokument._STdescription = CStr(syFunktionen.CheckDBNull(objReader.Item("STdescription"), syKonstanten.enumObjectType.FLEX_STR))
            objDokument._STdatum = CDate(syFunktionen.CheckDBNull(objReader.Item("STdatum"), syKonstanten.enumObjectType.FLEX_DAT))
            objDokument._STfileorig = CStr(syFunktionen.CheckDBNull(objReader.Item("STfileorig"), syKonstanten.enumObjectType.FLEX_STR))
            objDokument._STfilename = CStr(syFunktionen.CheckDBNull(objReader.Item("STfilename"), syKonstanten.enumObjectType.FLEX_STR))
            objDokument._STfilesize = CLng(syFunktionen.CheckDBNull(objReader.Item("STfilesize"), syKonstanten.enumObjectType.FLEX_LNG))
            objDokument._STfiletype = CStr(syFunktionen.CheckDBNull(objReader.Item("STfiletype"), syKonstanten.enumObjectType.FLEX_STR))
            objDokument._SThash = CStr(syFunktionen.CheckDBNull(objReader.Item("SThash"), syKonstanten.enumObjectType.FLEX_STR))
            objDokument._STrevision = CLng(syFunktionen.CheckDBNull(objReader.Item("STrevision"), syKonstanten.enumObjectType.FLEX_LNG))
            ' Boolean flags go through FLEX_BOO and then CInt, and in VB CInt(True) gives -1.
            objDokument._STcheckout = CInt(syFunktionen.CheckDBNull(objReader.Item("STcheckout"), syKonstanten.enumObjectType.FLEX_BOO))
            objDokument._STstoremode = CStr(syFunktionen.CheckDBNull(objReader.Item("STstoremode"), syKonstanten.enumObjectType.FLEX_STR))
            objDokument._STklasse = CStr(syFunktionen.CheckDBNull(objReader.Item("STklasse"), syKonstanten.enumObjectType.FLEX_STR))

            objDokument._STinaktiv = CInt(syFunktionen.CheckDBNull(objReader.Item("STinaktiv"), syKonstanten.enumObjectType.FLEX_BOO))
            objDokument._STweb = CInt(syFunktionen.CheckDBNull(objReader.Item("STweb"), syKonstanten.enumObjectType.FLEX_BOO))

            ' The pair string is used as both key and value, because tmpList only serves
            ' membership checks.
            tmpList.Add(objDokument.DTOeinheitennr & "_" & objDokument.DTOstoreid.ToString, objDokument.DTOeinheitennr & "_" & objDokument.DTOstoreid.ToString)
            lstDOK_TOP.Add(DokListCounter, objDokument)
        Loop

        objReader.Close()

        Exit Sub

err_:
        ' On any error, the reader is closed and a message box is shown. The sub then returns
        ' normally without rethrowing.
        If objReader IsNot Nothing AndAlso Not objReader.IsClosed Then objReader.Close()
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_DOK_TOP")

    End Sub

    ''' <summary>
    ''' The argument is used directly as the list key, which is the 1-based load counter. An absent
    ''' key or any exception during the lookup yields Nothing.
    ''' </summary>
    Public Function Get_DOK_TOP(ByVal mDTOprojektnr As Long) As DOK_TOP

        Dim tmp As DOK_TOP

        Try
            tmp = (CType(lstDOK_TOP.Item(mDTOprojektnr), DOK_TOP))
        Catch ex As Exception
            tmp = Nothing
        End Try

        Return tmp

    End Function

    Public Property Count_DOK_TOP() As Long

        Get
            ' The number of entries accepted by the most recent load.
            Count_DOK_TOP = lstDOK_TOP.Count()
        End Get

        Set(ByVal Value As Long)

        End Set

    End Property

End Class
