' Reads and writes supplier condition rows (ER_LIEF), link rows between a GFMgfnummer and a
' GFMmangelid (GFALL_MG) and rows of AD_INT through OleDb commands on the shared connection gCnn,
' which has to be open before any method runs. Each record class writes the row described by the
' instance passed in, not by itself, so callers fill an object and hand it to a method of any
' instance. Each list class runs a SELECT built from caller-supplied clause text and stores one
' object per row in a SortedList keyed by the row's position in the reader. Most write methods
' report failures in a message box and return False rather than raising.
Imports Microsoft.VisualBasic
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen
Imports System.Windows.Forms

''' <summary>
'''ER_LIEF
''' </summary>
''' <remarks></remarks>
Public Class ER_LIEF
    ''' <summary>
    ''' Together with mERLadnr this forms the key used in every WHERE clause below;
    ''' Insert_Update_ER_LIEF treats -1 here, with all numeric conditions zero, as a request to
    ''' delete.
    ''' </summary>
    Private mERLprojektnr As Long
    Private mERLadnr As Long
    ''' <summary>
    ''' Filled only by ER_LIEFListe from the joined ADRESSE.ADsube column; none of the write methods
    ''' put it into ER_LIEF.
    ''' </summary>
    Private m_ADsubeU As String
    Private mERLeavorlagenr As String 'eAV-Vorlagenummer 
    Private mERLwcd As String ' Währung ?? sollte sinnvoll sein !
    Private mERLustproz As Decimal ' mwst Satz
    Private mERLprfrist As Long ' Prüfungsfrist
    Private mERLskontoproz As Decimal
    Private mERLskontotage As Long
    Private mERLnettotage As Long

    ''' <summary>
    ''' Deletes the row matching the argument's ERLprojektnr and ERLadnr; a failure from OleCommand
    ''' returns False directly, while an exception shows its number and text before returning False.
    ''' </summary>
    Public Function Delete_ER_LIEF(ByVal mER_LIEF As ER_LIEF) As Boolean
        On Error GoTo Err_Delete_ER_LIEF
        Dim mstrDeleteCmd As String
        Dim mOleCmd As OleDbCommand
        mstrDeleteCmd = "DELETE FROM ER_LIEF" _
            & " WHERE ERLprojektnr = " & mER_LIEF.ERLprojektnr _
            & " AND ERLadnr" _
            & " = " & mER_LIEF.ERLadnr
        mOleCmd = New OleDbCommand(mstrDeleteCmd, gCnn)
        ' When OleCommand succeeds, control returns True here and never falls through into the
        ' error label below.
        If OleCommand(mOleCmd, "ER_LIEF") = False Then Return False
        Return True
Err_Delete_ER_LIEF:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ER_LIEF")
        Delete_ER_LIEF = False
    End Function

    ''' <summary>
    ''' Rewrites every condition column of the existing row keyed by ERLprojektnr and ERLadnr. The
    ''' key columns are also set, to the same values they are matched on, so the key itself cannot
    ''' change through this method.
    ''' </summary>
    Public Function Update_ER_LIEF(ByVal mER_LIEF As ER_LIEF) As Boolean
        Dim objER_LIEF As New ER_LIEF
        On Error GoTo Err_Update_ER_LIEF
        Dim mstrUpdateCmd As String
        Dim mOleCmd As OleDbCommand
        ' Decimal rates pass through StrFld before being wrapped in gAZ, while Long values are
        ' concatenated as they are; only the two string columns go in as ? placeholders.
        mstrUpdateCmd = "UPDATE ER_LIEF set" _
            & " ERLprojektnr = " & gAZ & mER_LIEF.ERLprojektnr & gAZ _
            & ", ERLadnr = " & gAZ & mER_LIEF.ERLadnr & gAZ _
            & ", ERLeavorlagenr = ?" _
            & ", ERLwcd = ?" _
            & ", ERLustproz = " & gAZ & StrFld(mER_LIEF.ERLustproz) & gAZ _
            & ", ERLprfrist = " & gAZ & mER_LIEF.ERLprfrist & gAZ _
            & ", ERLskontoproz = " & gAZ & StrFld(mER_LIEF.ERLskontoproz) & gAZ _
            & ", ERLskontotage = " & gAZ & mER_LIEF.ERLskontotage & gAZ _
             & ", ERLnettotage = " & gAZ & mER_LIEF.ERLnettotage & gAZ _
              & "  WHERE ERLprojektnr = " & mER_LIEF.ERLprojektnr _
            & " AND ERLadnr = " & mER_LIEF.ERLadnr
        mOleCmd = New OleDbCommand(mstrUpdateCmd, gCnn)
        ' OleDb binds ? placeholders by position, not by name, so these two AddWithValue calls
        ' must stay in the same order as ERLeavorlagenr and ERLwcd appear in the SQL text. A
        ' Nothing property is sent as an empty string.
        mOleCmd.Parameters.AddWithValue("@ERLeavorlagenr", If(mER_LIEF.ERLeavorlagenr, ""))
        mOleCmd.Parameters.AddWithValue("@ERLwcd", If(mER_LIEF.ERLwcd, ""))
        If OleCommand(mOleCmd, "ER_LIEF") = False Then Return False
        Return True
Err_Update_ER_LIEF:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update ER_LIEF")
        Update_ER_LIEF = False
    End Function

    ''' <summary>
    ''' Adds a new row and returns True on success. A duplicate-key error returns False without a
    ''' message, so callers cannot tell it apart from a failure reported by OleCommand.
    ''' </summary>
    Public Function Insert_ER_LIEF(ByVal mER_LIEF As ER_LIEF) As Boolean
        On Error GoTo Err_Insert_ER_LIEF
        Dim mstrInsertCmd As String
        Dim mOleCmd As OleDbCommand
        ' Column list and VALUES list are positional; adding a column means inserting it at the
        ' same index in both, and, if it is a ? placeholder, adding its parameter in the matching
        ' order below.
        mstrInsertCmd = "INSERT INTO ER_LIEF" _
            & " (ERLprojektnr, ERLadnr, ERLeavorlagenr, ERLwcd, ERLustproz, ERLprfrist, " _
            & "ERLskontoproz, ERLskontotage, ERLnettotage" _
            & ") VALUES (" _
            & gAZ & mER_LIEF.ERLprojektnr & gAZ & ", " _
            & gAZ & mER_LIEF.ERLadnr & gAZ & ", " _
        & "?, " _
        & "?, " _
        & gAZ & StrFld(mER_LIEF.ERLustproz) & gAZ & ", " _
        & gAZ & mER_LIEF.ERLprfrist & gAZ & ", " _
        & gAZ & StrFld(mER_LIEF.ERLskontoproz) & gAZ & ", " _
        & gAZ & mER_LIEF.ERLskontotage & gAZ & ", " _
         & gAZ & mER_LIEF.ERLnettotage & gAZ _
            & ")"
        mOleCmd = New OleDbCommand(mstrInsertCmd, gCnn)
        ' Same positional binding as in Update_ER_LIEF: the first ? is ERLeavorlagenr, the second
        ' ERLwcd.
        mOleCmd.Parameters.AddWithValue("@ERLeavorlagenr", If(mER_LIEF.ERLeavorlagenr, ""))
        mOleCmd.Parameters.AddWithValue("@ERLwcd", If(mER_LIEF.ERLwcd, ""))
        If OleCommand(mOleCmd, "ER_LIEF") = False Then Return False
        Return True
Err_Insert_ER_LIEF:
        ' A duplicate key ends the method quietly with False; any other error is shown before
        ' returning False.
        If DupKeyError(Err.Description) = True Then
            Return False
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ER_LIEF")
        Insert_ER_LIEF = False
    End Function

    ''' <summary>
    ''' Saves conditions with an insert-first approach: try INSERT, and if the key already exists,
    ''' fall back to Update_ER_LIEF from the error handler. ExecuteNonQuery is called directly
    ''' instead of through OleCommand so that a duplicate-key exception reaches the handler. A
    ''' special all-zero record deletes the row instead.
    ''' </summary>
    Public Function Insert_Update_ER_LIEF(ByVal mER_LIEF As ER_LIEF) As Boolean
        On Error GoTo Err_Insert_Update_ER_LIEF
        Dim mstrInsertCmd As String
        Dim mOleCmd As OleDbCommand
        With mER_LIEF
            ' wenn alle Werte = 0 dann Datensatz löschen 
            If .ERLprojektnr = -1 And .ERLustproz = 0 And .ERLskontoproz = 0 And .ERLskontotage = 0 And .ERLnettotage = 0 And .ERLprfrist = 0 Then
                ' Example: ERLprojektnr -1 with ERLustproz, ERLskontoproz, ERLskontotage,
                ' ERLnettotage and ERLprfrist all 0 goes down this path. The result of
                ' Delete_ER_LIEF is not checked, so the message and True follow even if the delete
                ' failed.
                Call Delete_ER_LIEF(mER_LIEF)
                MsgBox("Konditionssatz wurde gelöscht", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Lieferantenkonditionen")
                Return True
            End If
        End With
        ' Same statement as in Insert_ER_LIEF; both must be kept in step when columns change.
        mstrInsertCmd = "INSERT INTO ER_LIEF" _
            & " (ERLprojektnr, ERLadnr, ERLeavorlagenr, ERLwcd, ERLustproz, ERLprfrist, " _
            & "ERLskontoproz, ERLskontotage, ERLnettotage" _
            & ") VALUES (" _
            & gAZ & mER_LIEF.ERLprojektnr & gAZ & ", " _
            & gAZ & mER_LIEF.ERLadnr & gAZ & ", " _
            & "?, " _
            & "?, " _
            & gAZ & StrFld(mER_LIEF.ERLustproz) & gAZ & ", " _
            & gAZ & mER_LIEF.ERLprfrist & gAZ & ", " _
            & gAZ & StrFld(mER_LIEF.ERLskontoproz) & gAZ & ", " _
            & gAZ & mER_LIEF.ERLskontotage & gAZ & ", " _
            & gAZ & mER_LIEF.ERLnettotage & gAZ _
            & ")"
        mOleCmd = New OleDbCommand(mstrInsertCmd, gCnn)
        mOleCmd.Parameters.AddWithValue("@ERLeavorlagenr", If(mER_LIEF.ERLeavorlagenr, ""))
        mOleCmd.Parameters.AddWithValue("@ERLwcd", If(mER_LIEF.ERLwcd, ""))
        ' Any exception here, duplicate key or not, jumps to Err_Insert_Update_ER_LIEF, so the
        ' success message below appears only after the insert ran without error.
        mOleCmd.ExecuteNonQuery()
        MsgBox("Konditionen wurden gespeichert", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Lieferantenkonditionen speichern")
        Return True
Err_Insert_Update_ER_LIEF:
        ' A duplicate key here means a row for this ERLprojektnr and ERLadnr already exists, so
        ' the same values are written with Update_ER_LIEF. The message and the True result follow
        ' only a successful update.
        If DupKeyError(Err.Description) = True Then
            If Update_ER_LIEF(mER_LIEF) = False Then Return False
            MsgBox("Konditionssatz wurde gespeichert", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Lieferantenkonditionen speichern")
            Return True
        End If
        ' Errors other than a duplicate key end in a message titled like Insert_ER_LIEF and a
        ' False result.
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ER_LIEF")
        Insert_Update_ER_LIEF = False
    End Function

    Public Property ERLprojektnr() As Long
        Get
            ERLprojektnr = mERLprojektnr
        End Get
        Set(ByVal value As Long)
            mERLprojektnr = value
        End Set
    End Property
    Public Property ERLadnr() As Long
        Get
            ERLadnr = mERLadnr
        End Get
        Set(ByVal value As Long)
            mERLadnr = value
        End Set
    End Property
    Public Property ERLeavorlagenr() As String 'eAV-Vorlagenummer 
        Get
            ERLeavorlagenr = mERLeavorlagenr
        End Get
        Set(ByVal value As String)
            mERLeavorlagenr = value
        End Set
    End Property
    Public Property ERLwcd() As String  ' Währung ?? sollte sinnvoll sein !
        Get
            ERLwcd = mERLwcd
        End Get
        Set(ByVal value As String)
            mERLwcd = value
        End Set
    End Property
    Public Property ERLustproz() As Decimal ' mwst Satz
        Get
            ERLustproz = mERLustproz
        End Get
        Set(ByVal value As Decimal)
            mERLustproz = value
        End Set
    End Property
    Public Property ERLprfrist() As Long ' Prüfungsfrist
        Get
            ERLprfrist = mERLprfrist
        End Get
        Set(ByVal value As Long)
            mERLprfrist = value
        End Set
    End Property
    Public Property ERLskontoproz() As Decimal ' Skontosatz 
        Get
            ERLskontoproz = mERLskontoproz
        End Get
        Set(ByVal value As Decimal)
            mERLskontoproz = value
        End Set
    End Property
    Public Property ERLskontotage() As Long ' Skontotage 
        Get
            ERLskontotage = mERLskontotage
        End Get
        Set(ByVal value As Long)
            mERLskontotage = value
        End Set
    End Property
    Public Property ERLnettotage() As Long ' Zahlungsziel netto in Tagen
        Get
            ERLnettotage = mERLnettotage
        End Get
        Set(ByVal value As Long)
            mERLnettotage = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only in practice for persistence: set from the join in Load_ER_LIEF_Liste and used for
    ''' display-side data, not written back.
    ''' </summary>
    Public Property _ADsubeU() As String
        Get
            _ADsubeU = m_ADsubeU
        End Get
        Set(ByVal value As String)
            m_ADsubeU = value
        End Set
    End Property
End Class

''' <summary>
''' Holds ER_LIEF objects loaded by Load_ER_LIEF_Liste; each load replaces the previous contents.
''' </summary>
Public Class ER_LIEFListe
    Private lstER_LIEF As SortedList
    Sub New()
        lstER_LIEF = New SortedList
    End Sub
    ''' <summary>
    ''' Builds SELECT gSQLlimit columns FROM ER_LIEF LEFT JOIN ADRESSE gSQLwhere, so gSQLlimit is
    ''' placed right after SELECT and gSQLwhere must carry its own keywords such as WHERE or ORDER
    ''' BY. With both empty, all ER_LIEF rows are read.
    ''' </summary>
    Public Sub Load_ER_LIEF_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        lstER_LIEF.Clear()
        Dim mER_LIEF As ER_LIEF
        On Error GoTo Err_Load_ER_LIEF_Liste
        Dim mstrSelect As String
        Dim mOleCmd As OleDbCommand
        Dim mOleReader As OleDbDataReader
        Dim mlngRowCount As Long
        ' The LEFT JOIN keeps ER_LIEF rows that have no matching ADRESSE.ADadnr; for them ADsube
        ' is DBNull and goes through CheckDBNull like the other columns.
        mstrSelect = "SELECT " & gSQLlimit & " ER_LIEF.*, ADRESSE.ADsube as ADsube  FROM ER_LIEF LEFT JOIN ADRESSE ON ER_LIEF.ERLadnr = ADRESSE.ADadnr " & gSQLwhere
        mOleCmd = New OleDbCommand(mstrSelect, gCnn)
        mOleReader = mOleCmd.ExecuteReader
        While mOleReader.Read
            mlngRowCount = mlngRowCount + 1
            mER_LIEF = New ER_LIEF
            mER_LIEF.ERLprojektnr = CheckDBNull(mOleReader.Item("ERLprojektnr"), enumObjectType.LngType)
            mER_LIEF.ERLadnr = CheckDBNull(mOleReader.Item("ERLadnr"), enumObjectType.LngType)
            mER_LIEF.ERLeavorlagenr = CheckDBNull(mOleReader.Item("ERLeavorlagenr"), enumObjectType.StrType)
            mER_LIEF.ERLwcd = CheckDBNull(mOleReader.Item("ERLwcd"), enumObjectType.StrType)
            mER_LIEF.ERLustproz = CheckDBNull(mOleReader.Item("ERLustproz"), enumObjectType.CurType)
            mER_LIEF.ERLprfrist = CheckDBNull(mOleReader.Item("ERLprfrist"), enumObjectType.LngType)
            mER_LIEF.ERLskontoproz = CheckDBNull(mOleReader.Item("ERLskontoproz"), enumObjectType.CurType)
            mER_LIEF.ERLskontotage = CheckDBNull(mOleReader.Item("ERLskontotage"), enumObjectType.LngType)
            mER_LIEF.ERLnettotage = CheckDBNull(mOleReader.Item("ERLnettotage"), enumObjectType.LngType)
            mER_LIEF._ADsubeU = CheckDBNull(mOleReader.Item("ADsube"), enumObjectType.StrType)
            ' Keys are the running row counter 1, 2, 3, and so on, so the list keeps reader order
            ' and each key is unique even when ERLprojektnr repeats.
            lstER_LIEF.Add(mlngRowCount, mER_LIEF)
        End While
        mOleReader.Close()
Exit_Load_ER_LIEF_Liste:
        Exit Sub
Err_Load_ER_LIEF_Liste:
        ' An error in the middle of the loop closes the reader and shows a message; rows read
        ' before the error stay in the list, so a partial result is possible.
        If mOleReader IsNot Nothing Then mOleReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_ER_LIEF")
        GoTo Exit_Load_ER_LIEF_Liste
    End Sub
    ''' <summary>
    ''' Looks up the entry whose key equals the argument. Because the keys are row positions from
    ''' the load, passing 2 returns the second row read, whatever its ERLprojektnr is. A key not
    ''' present gives Nothing from SortedList, and any exception also yields Nothing.
    ''' </summary>
    Public Function Get_ER_LIEF(ByVal mERLprojektnr As Long) As ER_LIEF
        Get_ER_LIEF = Nothing
        Try
            Get_ER_LIEF = lstER_LIEF.Item(mERLprojektnr)
        Catch
            Get_ER_LIEF = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Reports how many rows the last load stored; the setter body is empty, so assignments have no
    ''' effect.
    ''' </summary>
    Public Property Count_ER_LIEF() As Long
        Get
            Count_ER_LIEF = lstER_LIEF.Count
        End Get
        Set(ByVal value As Long)

        End Set
    End Property
End Class

''' <summary>
''' One row of GFALL_MG, keyed in the SQL below by GFMgfnummer together with GFMmangelid, with
''' GFMart as the only non-key column.
''' </summary>
Public Class GFALL_MG
    Private mGFMgfnummer As Long
    Private mGFMmangelid As Long
    Private mGFMart As String '' name sagt alles 
    ''' <summary>
    ''' Removes the single row matching both key values of the argument; errors are shown and give
    ''' False.
    ''' </summary>
    Public Function Delete_GFALL_MG(ByVal mGFALL_MG As GFALL_MG) As Boolean
        On Error GoTo Err_Delete_GFALL_MG
        Dim mstrDeleteCmd As String
        Dim mOleCmd As OleDbCommand
        mstrDeleteCmd = "DELETE FROM GFALL_MG" _
            & " WHERE GFMgfnummer = " & mGFALL_MG.GFMgfnummer _
            & " AND GFMmangelid = " & mGFALL_MG.GFMmangelid
        mOleCmd = New OleDbCommand(mstrDeleteCmd, gCnn)
        If OleCommand(mOleCmd, "GFALL_MG") = False Then Return False
        Return True
Err_Delete_GFALL_MG:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_GFALL_MG")
        Delete_GFALL_MG = False
    End Function
    ''' <summary>
    ''' Applies a change of GFMmangelid for one GFMgfnummer by comparing the previous id with the
    ''' new one in the argument. Example: old 0, new 7 inserts a row; old 5, new 7 moves the row
    ''' from 5 to 7 and rewrites GFMart; old 5, new 0 deletes row 5.
    ''' </summary>
    Public Function Update_GFALL_MG_GF(ByVal mGFALL_MG As GFALL_MG, ByVal mMangelidAlt As Long) As Boolean
        Dim objGFALL_MG As New GFALL_MG
        On Error GoTo Err_Update_GFALL_MG_GF
        Dim mstrUpdateCmd As String
        Dim mOleCmd As OleDbCommand
        ' neue Mangelid eingetragen ? 
        If mMangelidAlt = 0 Then
            ' Insert branch: GFMart is the only ? placeholder, in the second position.
            mstrUpdateCmd = "INSERT INTO GFALL_MG (GFMgfnummer, GFMart, GFMmangelid) VALUES (" _
                        & gAZ & mGFALL_MG.GFMgfnummer & gAZ & ", " _
                        & "?, " _
                        & gAZ & mGFALL_MG.GFMmangelid & gAZ _
                        & ")"

        Else
            ' Mangelid <>0 = update 
            ' Wenn Id <> 0 dann Update  sonst Delete 
            If mGFALL_MG.GFMmangelid <> 0 Then
                ' The WHERE clause matches the previous id mMangelidAlt while SET writes the new
                ' id, which is how the key of an existing row is changed.
                mstrUpdateCmd = "UPDATE GFALL_MG set" _
                    & " GFMgfnummer = " & gAZ & mGFALL_MG.GFMgfnummer & gAZ _
                    & ", GFMart = ?" _
                    & ", GFMmangelid = " & gAZ & mGFALL_MG.GFMmangelid & gAZ _
                    & "  WHERE GFMgfnummer = " & mGFALL_MG.GFMgfnummer _
                & " AND GFMmangelid = " & mMangelidAlt
            Else
                ' Delete branch, taken when the new id is 0; this statement has no placeholder.
                mstrUpdateCmd = "DELETE FROM GFALL_MG" _
                    & " WHERE GFMgfnummer = " & mGFALL_MG.GFMgfnummer _
                     & " AND GFMmangelid = " & mMangelidAlt
            End If
        End If
        mOleCmd = New OleDbCommand(mstrUpdateCmd, gCnn)
        ' Only the INSERT and UPDATE texts contain ?, and the numeric values cannot contribute
        ' one, so the parameter is added exactly when a placeholder needs it and skipped for the
        ' DELETE.
        If mstrUpdateCmd.Contains("?") Then mOleCmd.Parameters.AddWithValue("@GFMart", If(mGFALL_MG.GFMart, ""))
        mOleCmd.ExecuteNonQuery()
        Return True
Err_Update_GFALL_MG_GF:
        ' A duplicate key, for example inserting or moving to an id that already exists for this
        ' GFMgfnummer, is treated as success and returns True without a message.
        If DupKeyError(Err.Description) = True Then
            Return True
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GFALL_MG_GF")
        Update_GFALL_MG_GF = False
    End Function
    ''' <summary>
    ''' Rewrites GFMart for the row matching the argument's own keys. Both the WHERE and the SET use
    ''' the same GFMmangelid, so the key values stay as they were; use Update_GFALL_MG_GF to change
    ''' the id.
    ''' </summary>
    Public Function Update_GFALL_MG(ByVal mGFALL_MG As GFALL_MG) As Boolean
        Dim objGFALL_MG As New GFALL_MG
        On Error GoTo Err_Update_GFALL_MG
        Dim mstrUpdateCmd As String
        Dim mOleCmd As OleDbCommand
        ' The single ? is GFMart, bound by the parameter added next.
        mstrUpdateCmd = "UPDATE GFALL_MG set" _
            & " GFMgfnummer = " & gAZ & mGFALL_MG.GFMgfnummer & gAZ _
            & ", GFMart = ?" _
            & ", GFMmangelid = " & gAZ & mGFALL_MG.GFMmangelid & gAZ _
            & "  WHERE GFMgfnummer = " & mGFALL_MG.GFMgfnummer _
        & " AND GFMmangelid = " & mGFALL_MG.GFMmangelid
        mOleCmd = New OleDbCommand(mstrUpdateCmd, gCnn)
        mOleCmd.Parameters.AddWithValue("@GFMart", If(mGFALL_MG.GFMart, ""))
        If OleCommand(mOleCmd, "GFALL_MG") = False Then Return False
        Return True
Err_Update_GFALL_MG:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update GFALL_MG")
        Update_GFALL_MG = False
    End Function
    ''' <summary>
    ''' Adds a link row. Unlike Insert_ER_LIEF, a duplicate key here returns True, so an already
    ''' existing pairing counts as saved.
    ''' </summary>
    Public Function Insert_GFALL_MG(ByVal mGFALL_MG As GFALL_MG) As Boolean
        On Error GoTo Err_Insert_GFALL_MG
        Dim mstrInsertCmd As String
        Dim mOleCmd As OleDbCommand
        mstrInsertCmd = "INSERT INTO GFALL_MG" _
            & " (GFMgfnummer, GFMart, GFMmangelid" _
            & ") VALUES (" _
            & gAZ & mGFALL_MG.GFMgfnummer & gAZ & ", " _
            & "?, " _
            & gAZ & mGFALL_MG.GFMmangelid & gAZ _
            & ")"
        mOleCmd = New OleDbCommand(mstrInsertCmd, gCnn)
        mOleCmd.Parameters.AddWithValue("@GFMart", If(mGFALL_MG.GFMart, ""))
        mOleCmd.ExecuteNonQuery()
        Return True
Err_Insert_GFALL_MG:
        ' Duplicate key: True with no message; other errors are shown and give False.
        If DupKeyError(Err.Description) = True Then
            Return True
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert GFALL_MG")
        Insert_GFALL_MG = False
    End Function
    Public Property GFMgfnummer() As Long 'Geschäftsfall-Nummer 
        Get
            GFMgfnummer = mGFMgfnummer
        End Get
        Set(ByVal value As Long)
            mGFMgfnummer = value
        End Set
    End Property
    Public Property GFMmangelid() As Long
        Get
            GFMmangelid = mGFMmangelid
        End Get
        Set(ByVal value As Long)
            mGFMmangelid = value
        End Set
    End Property
    Public Property GFMart() As String '' name sagt alles 
        Get
            GFMart = mGFMart
        End Get
        Set(ByVal value As String)
            mGFMart = value
        End Set
    End Property

End Class
''' <summary>
''' Holds GFALL_MG objects from the last call to Load_GFALL_MG_Liste, keyed by load position.
''' </summary>
Public Class GFALL_MGListe
    Private lstGFALL_MG As SortedList
    Sub New()
        lstGFALL_MG = New SortedList
    End Sub
    ''' <summary>
    ''' Builds SELECT gSQLlimit * FROM GFALL_MG gSQLwhere; clears earlier contents first, and on
    ''' error keeps the rows read so far, closes the reader and shows a message.
    ''' </summary>
    Public Sub Load_GFALL_MG_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        lstGFALL_MG.Clear()
        Dim mGFALL_MG As GFALL_MG
        On Error GoTo Err_Load_GFALL_MG_Liste
        Dim mstrSelect As String
        Dim mOleCmd As OleDbCommand
        Dim mOleReader As OleDbDataReader
        Dim mlngRowCount As Long
        mstrSelect = "SELECT " & gSQLlimit & " * FROM GFALL_MG " & gSQLwhere
        mOleCmd = New OleDbCommand(mstrSelect, gCnn)
        mOleReader = mOleCmd.ExecuteReader
        While mOleReader.Read
            mlngRowCount = mlngRowCount + 1
            mGFALL_MG = New GFALL_MG
            mGFALL_MG.GFMgfnummer = CheckDBNull(mOleReader.Item("GFMgfnummer"), enumObjectType.LngType)
            mGFALL_MG.GFMart = CheckDBNull(mOleReader.Item("GFMart"), enumObjectType.StrType)
            mGFALL_MG.GFMmangelid = CheckDBNull(mOleReader.Item("GFMmangelid"), enumObjectType.LngType)
            ' Keys 1, 2, 3 in reader order; Get_GFALL_MG therefore selects by position, not by
            ' GFMgfnummer.
            lstGFALL_MG.Add(mlngRowCount, mGFALL_MG)
        End While
        mOleReader.Close()
Exit_Load_GFALL_MG_Liste:
        Exit Sub
Err_Load_GFALL_MG_Liste:
        If mOleReader IsNot Nothing Then mOleReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_GFALL_MG")
        GoTo Exit_Load_GFALL_MG_Liste
    End Sub
    ''' <summary>
    ''' Returns the object stored under that row position, or Nothing when there is none or the
    ''' lookup raises.
    ''' </summary>
    Public Function Get_GFALL_MG(ByVal mGFMgfnummer As Long) As GFALL_MG
        Get_GFALL_MG = Nothing
        Try
            Get_GFALL_MG = lstGFALL_MG.Item(mGFMgfnummer)
        Catch
            Get_GFALL_MG = Nothing
        End Try
    End Function
    Public Property Count_GFALL_MG() As Long
        Get
            Count_GFALL_MG = lstGFALL_MG.Count
        End Get
        Set(ByVal value As Long)

        End Set
    End Property
End Class

''' <summary>
'''AD-IN-TXT
''' </summary>
''' <remarks></remarks>
Public Class AD_INTListe
    ''' <summary>
    ''' Holds AD_INT objects from the last load, keyed by load position like the other lists.
    ''' </summary>
    Private lstAD_INT As SortedList
    Sub New()
        lstAD_INT = New SortedList
    End Sub
    ''' <summary>
    ''' Builds SELECT gSQLlimit * FROM AD_INT gSQLwhere and copies ADIadnr, ADIart and ADIbem into
    ''' each object; the list is cleared first, and rows read before an error remain.
    ''' </summary>
    Public Sub Load_AD_INT_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        lstAD_INT.Clear()
        Dim mAD_INT As AD_INT
        On Error GoTo Err_Load_AD_INT_Liste
        Dim mstrSelect As String
        Dim mOleCmd As OleDbCommand
        Dim mOleReader As OleDbDataReader
        Dim mlngRowCount As Long
        mstrSelect = "SELECT " & gSQLlimit & " * FROM AD_INT " & gSQLwhere
        mOleCmd = New OleDbCommand(mstrSelect, gCnn)
        mOleReader = mOleCmd.ExecuteReader
        While mOleReader.Read
            mlngRowCount = mlngRowCount + 1
            mAD_INT = New AD_INT
            mAD_INT.ADIadnr = CheckDBNull(mOleReader.Item("ADIadnr"), enumObjectType.LngType)
            mAD_INT.ADIart = CheckDBNull(mOleReader.Item("ADIart"), enumObjectType.StrType)
            mAD_INT.ADIbem = CheckDBNull(mOleReader.Item("ADIbem"), enumObjectType.StrType)
            ' ADIf03 is not read from the row; it is only set to "0" when it is empty after the
            ' object is created.
            If mAD_INT.ADIf03 = "" Then mAD_INT.ADIf03 = "0"
            lstAD_INT.Add(mlngRowCount, mAD_INT)
        End While
        mOleReader.Close()
Exit_Load_AD_INT_Liste:
        Exit Sub
Err_Load_AD_INT_Liste:
        If mOleReader IsNot Nothing Then mOleReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_AD_INT")
        GoTo Exit_Load_AD_INT_Liste
    End Sub
    ''' <summary>
    ''' Looks up by row position from the load, not by ADIadnr value; a missing key or a failed
    ''' lookup gives Nothing.
    ''' </summary>
    Public Function Get_AD_INT(ByVal mADIadnr As Long) As AD_INT
        Get_AD_INT = Nothing
        Try
            Get_AD_INT = lstAD_INT.Item(mADIadnr)
        Catch
            Get_AD_INT = Nothing
        End Try
    End Function
    Public Property Count_AD_INT() As Long
        Get
            Count_AD_INT = lstAD_INT.Count
        End Get
        Set(ByVal value As Long)

        End Set
    End Property
End Class
