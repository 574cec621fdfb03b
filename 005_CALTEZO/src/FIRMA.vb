' Reads and writes company records in the FIRMA table through the shared OleDb connection gCnnM,
' with an alternative read from an XML file when gMainDbType is "XML". Insert_FIRMA and
' Update_FIRMA first pass the record through Replace_Az, then bind its text fields as positional
' parameters through AddText and hand the command to OleCommand. Delete_FIRMA builds its command
' without parameters. Read_FIRMA returns a filled FIRMA or Nothing, and on the database path it
' adds the FIRsql and FIRsqlsvr columns when reading FIRsql fails. Errors are shown in a message
' box and turned into a False or Nothing result rather than raised to the caller.
Imports System.Data
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Each instance carries one FIRMA row in its properties and also serves as the access object,
''' whose methods take another instance as the row to write.
''' </summary>
Public Class FIRMA

    ''' <summary>
    ''' Backing fields, one per FIRMA column; Insert_FIRMA fills both stamp pairs from Now and
    ''' gWinUser, while Update_FIRMA refreshes only the change pair and writes FIRerda and FIReruser
    ''' back from the object.
    ''' </summary>
    Dim mFIRRid As Long
    Dim mFIRname1 As String
    Dim mFIRname2 As String
    Dim mFIRland As String
    Dim mFIRplz As String
    Dim mFIRort As String
    Dim mFIRuidnr As String
    Dim mFIRdir_db As String
    Dim mFIRdir_dokvl As String
    Dim mFIRdir_dokabl As String
    Dim mFIRloek As String
    Dim mFIRaeda As DateTime
    Dim mFIRaeuser As String
    Dim mFIRerda As DateTime
    Dim mFIReruser As String
    Dim mFIRsql As String
    Dim mFIRsqlsvr As String

    ''' <summary>
    ''' The parameter has no declared type, so FIRRid is resolved at run time; the result is False
    ''' when OleCommand reports failure or an error is raised, True otherwise.
    ''' </summary>
    Public Function Delete_FIRMA(ByVal mFIRMA) As Boolean

        On Error GoTo errHandler

        ' The key is concatenated as a number, so FIRRid 42 gives DELETE FROM FIRMA WHERE FIRRid =
        ' 42.
        Dim nSQL As String = "DELETE FROM FIRMA WHERE FIRRid = " & mFIRMA.FIRRid
        Dim oleCmd As New OleDb.OleDbCommand(nSQL, gCnnM)
        If Not OleCommand(oleCmd, "FIRMA") Then Return False
        Return True

errHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_FIRMA")
        Return False

    End Function

    Public Function Update_FIRMA(ByVal mFIRMA As FIRMA) As Boolean

        Dim nSQL As String, oleCmd As OleDbCommand, ziel As New FIRMA
        On Error GoTo errHandler

        ' Replace_Az changes the passed object itself, so the caller's instance also ends up with
        ' double quotes turned into single quotes.
        Replace_Az(mFIRMA)

        ' Only text columns use ? markers; FIRRid, FIRaeda and FIRerda are placed into the SQL
        ' text between gAZ, and FIRaeda takes the current time, so every update refreshes the
        ' change stamp while the creation stamp is written back from the object.
        nSQL = "UPDATE FIRMA set " & _
                "FIRRid = " & gAZ & mFIRMA.FIRRid & gAZ & ", " & _
                "FIRname1 = ?, " & _
                "FIRname2 = ?, " & _
                "FIRland = ?, " & _
                "FIRplz = ?, " & _
                "FIRort = ?, " & _
                "FIRuidnr = ?, " & _
                "FIRdir_db = ?, " & _
                "FIRdir_dokvl = ?, " & _
                "FIRdir_dokabl = ?, " & _
                "FIRloek = ?, " & _
                "FIRaeda = " & gAZ & Now & gAZ & ", " & _
                "FIRaeuser = ?, " & _
                "FIRerda = " & gAZ & mFIRMA.FIRerda & gAZ & ", " & _
                "FIReruser = ?, " & _
                "FIRsql = ?, " & _
                "FIRsqlsvr = ?  " & _
                "WHERE FIRRid = " & mFIRMA.FIRRid

        ' OleDb binds ? markers by position, so the fourteen AddText calls must stay in the same
        ' order as the fourteen markers; the eleventh binds FIRaeuser and gets gWinUser instead of
        ' the object's value.
        oleCmd = New OleDb.OleDbCommand(nSQL, gCnnM)
        AddText(oleCmd, mFIRMA.FIRname1)
        AddText(oleCmd, mFIRMA.FIRname2)
        AddText(oleCmd, mFIRMA.FIRland)
        AddText(oleCmd, mFIRMA.FIRplz)
        AddText(oleCmd, mFIRMA.FIRort)
        AddText(oleCmd, mFIRMA.FIRuidnr)
        AddText(oleCmd, mFIRMA.FIRdir_db)
        AddText(oleCmd, mFIRMA.FIRdir_dokvl)
        AddText(oleCmd, mFIRMA.FIRdir_dokabl)
        AddText(oleCmd, mFIRMA.FIRloek)
        AddText(oleCmd, gWinUser)
        AddText(oleCmd, mFIRMA.FIReruser)
        AddText(oleCmd, mFIRMA.FIRsql)
        ' FIRsqlsvr is trimmed before binding, so " srv1 " is stored as "srv1".
        AddText(oleCmd, Trim(mFIRMA.FIRsqlsvr))
        ' Success is decided by OleCommand, and its False is passed on directly.
        If Not OleCommand(oleCmd, "FIRMA") Then Return False
        Return True

' Any raised error shows its number and description and yields False.
errHandler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update FIRMA")
        Return False

    End Function

    ''' <summary>
    ''' Creates a row with the object's FIRRid and text fields; both timestamps are set to Now and
    ''' both user columns to gWinUser, so the object's FIRaeda, FIRerda, FIRaeuser and FIReruser are
    ''' not stored.
    ''' </summary>
    Public Function Insert_FIRMA(ByVal mFIRMA As FIRMA) As Boolean

        On Error GoTo errHandler

        Replace_Az(mFIRMA)

        Dim nSQL As String
        nSQL = "INSERT INTO FIRMA (" & _
                            "FIRRid, " & _
                            "FIRname1, " & _
                            "FIRname2, " & _
                            "FIRland, " & _
                            "FIRplz, " & _
                            "FIRort, " & _
                            "FIRuidnr, " & _
                            "FIRdir_db, " & _
                            "FIRdir_dokvl, " & _
                            "FIRdir_dokabl, " & _
                            "FIRloek, " & _
                            "FIRaeda, " & _
                            "FIRaeuser, " & _
                            "FIRerda, " & _
                            "FIReruser, " & _
                             "FIRsql, " & _
                             "FIRsqlsvr) " & _
          "VALUES (" & _
                  gAZ & mFIRMA.FIRRid & gAZ & ", " & _
                  "?, " & _
                  "?, " & _
                  "?, " & _
                  "?, " & _
                  "?, " & _
                  "?, " & _
                  "?, " & _
                  "?, " & _
                  "?, " & _
                  "?, " & _
                  gAZ & Now & gAZ & ", " & _
                  "?, " & _
                  gAZ & Now & gAZ & ", " & _
                  "?, " & _
                  "?, " & _
                  "?)"
        ' Same positional binding as Update_FIRMA: fourteen markers, fourteen AddText calls, with
        ' the eleventh and twelfth both bound to gWinUser.
        Dim oleCmd As New OleDb.OleDbCommand(nSQL, gCnnM)
        AddText(oleCmd, mFIRMA.FIRname1)
        AddText(oleCmd, mFIRMA.FIRname2)
        AddText(oleCmd, mFIRMA.FIRland)
        AddText(oleCmd, mFIRMA.FIRplz)
        AddText(oleCmd, mFIRMA.FIRort)
        AddText(oleCmd, mFIRMA.FIRuidnr)
        AddText(oleCmd, mFIRMA.FIRdir_db)
        AddText(oleCmd, mFIRMA.FIRdir_dokvl)
        AddText(oleCmd, mFIRMA.FIRdir_dokabl)
        AddText(oleCmd, mFIRMA.FIRloek)
        AddText(oleCmd, gWinUser)
        AddText(oleCmd, gWinUser)
        AddText(oleCmd, mFIRMA.FIRsql)
        AddText(oleCmd, Trim(mFIRMA.FIRsqlsvr))
        If Not OleCommand(oleCmd, "FIRMA") Then Return False
        Return True

errHandler:
        ' Error number 5 is reported to the user as a record with this key already existing; any
        ' other error shows its number and description, and both cases return False.
        If Err.Number = 5 Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert FIRMA")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert FIRMA")
            Return False
        End If

    End Function

    ''' <summary>
    ''' The XML path returns a new, empty FIRMA when no row matches, while the database path returns
    ''' Nothing for no match and for any error, so callers must handle both results.
    ''' </summary>
    Public Function Read_FIRMA(ByVal nFIRRid As Long) As FIRMA

        Dim ziel As New FIRMA

        ' The XML path reads gPath & "\PelvetorMain.xml" on every call. It copies values through
        ' CheckDBNull and returns the first row whose FIRRid matches.
        If gMainDbType = "XML" Then
            Dim ds As New DataSet
            ds.ReadXml(gPath & "\PelvetorMain.xml")
            Dim lrow As Long = ds.Tables("FIRMA").Rows.Count
            Dim drow As DataRow
            ' Rows are 0-based, so i runs from 1 and the row index is i - 1; with an empty table
            ' the loop does not run.
            For i As Long = 1 To lrow
                drow = ds.Tables("FIRMA").Rows(i - 1)
                If nFIRRid = drow("FIRRid") Then
                    ziel.FIRRid = drow("FIRRid")
                    ziel.FIRname1 = CheckDBNull(drow("FIRname1"), enumObjectType.StrType)
                    ziel.FIRname2 = CheckDBNull(drow("FIRname2"), enumObjectType.StrType)
                    ziel.FIRland = CheckDBNull(drow("FIRland"), enumObjectType.StrType)
                    ziel.FIRplz = CheckDBNull(drow("FIRplz"), enumObjectType.StrType)
                    ziel.FIRort = CheckDBNull(drow("FIRort"), enumObjectType.StrType)
                    ziel.FIRuidnr = CheckDBNull(drow("FIRuidnr"), enumObjectType.StrType)
                    ziel.FIRdir_db = CheckDBNull(drow("FIRdir_db"), enumObjectType.StrType)
                    ziel.FIRdir_dokvl = CheckDBNull(drow("FIRdir_dokvl"), enumObjectType.StrType)
                    ziel.FIRdir_dokabl = CheckDBNull(drow("FIRdir_dokabl"), enumObjectType.StrType)
                    ziel.FIRloek = CheckDBNull(drow("FIRloek"), enumObjectType.StrType)
                    ziel.FIRaeda = CheckDBNull(drow("FIRaeda"), enumObjectType.trDate)
                    ziel.FIRaeuser = CheckDBNull(drow("FIRaeuser"), enumObjectType.StrType)
                    ziel.FIRerda = CheckDBNull(drow("FIRerda"), enumObjectType.trDate)
                    ziel.FIReruser = CheckDBNull(drow("FIReruser"), enumObjectType.StrType)
                    ziel.FIRsql = CheckDBNull(drow("FIRsql"), enumObjectType.StrType)
                    ziel.FIRsqlsvr = CheckDBNull(drow("FIRsqlsvr"), enumObjectType.StrType)
                    Exit For
                End If
            Next
            Return ziel
        End If

        ' The loop repeats the query only after the schema upgrade below; every other path leaves
        ' through Exit While or Return. Example: on a table without FIRsql the first pass fails
        ' reading that column, both columns are added, and the second pass reads them and exits.
        While True
            Try
                Dim sSQL As String = "SELECT * FROM FIRMA WHERE FIRRid = " & nFIRRid
                Dim oleCmd As New OleDb.OleDbCommand(sSQL, gCnnM)
                Dim oleReader As OleDbDataReader = oleCmd.ExecuteReader
                ' Read is called once, so only the first matching row is used, and HasRows then
                ' tells whether the key exists.
                oleReader.Read()

                If oleReader.HasRows Then
                    ziel.FIRRid = CheckDBNull(oleReader("FIRRid"), enumObjectType.trLong)
                    ziel.FIRname1 = CheckDBNull(oleReader("FIRname1"), enumObjectType.StrType)
                    ziel.FIRname2 = CheckDBNull(oleReader("FIRname2"), enumObjectType.StrType)
                    ziel.FIRland = CheckDBNull(oleReader("FIRland"), enumObjectType.StrType)
                    ziel.FIRplz = CheckDBNull(oleReader("FIRplz"), enumObjectType.StrType)
                    ziel.FIRort = CheckDBNull(oleReader("FIRort"), enumObjectType.StrType)
                    ziel.FIRuidnr = CheckDBNull(oleReader("FIRuidnr"), enumObjectType.StrType)
                    ziel.FIRdir_db = CheckDBNull(oleReader("FIRdir_db"), enumObjectType.StrType)
                    ziel.FIRdir_dokvl = CheckDBNull(oleReader("FIRdir_dokvl"), enumObjectType.StrType)
                    ziel.FIRdir_dokabl = CheckDBNull(oleReader("FIRdir_dokabl"), enumObjectType.StrType)
                    ziel.FIRloek = CheckDBNull(oleReader("FIRloek"), enumObjectType.StrType)
                    ziel.FIRaeda = CheckDBNull(oleReader("FIRaeda"), enumObjectType.trDate)
                    ziel.FIRaeuser = CheckDBNull(oleReader("FIRaeuser"), enumObjectType.StrType)
                    ziel.FIRerda = CheckDBNull(oleReader("FIRerda"), enumObjectType.trDate)
                    ziel.FIReruser = CheckDBNull(oleReader("FIReruser"), enumObjectType.StrType)
                    ' Reading FIRsql doubles as the schema check: if the column lookup throws, the
                    ' reader is closed first so the connection can run the ALTER and UPDATE
                    ' commands.
                    Try
                        ziel.FIRsql = CheckDBNull(oleReader("FIRsql"), enumObjectType.StrType)
                    Catch ex As Exception
                        oleReader.Close()
                        sSQL = "ALTER TABLE FIRMA ADD COLUMN FIRsql CHAR(1)"
                        oleCmd = New OleDb.OleDbCommand(sSQL, gCnnM)
                        oleCmd.ExecuteNonQuery()
                        ' Existing rows get FIRsql 'A'; FIRsqlsvr is added without a value.
                        sSQL = "UPDATE FIRMA set FIRsql = 'A'"
                        oleCmd = New OleDb.OleDbCommand(sSQL, gCnnM)
                        oleCmd.ExecuteNonQuery()
                        sSQL = "ALTER TABLE FIRMA ADD COLUMN FIRsqlsvr CHAR(100)"
                        oleCmd = New OleDb.OleDbCommand(sSQL, gCnnM)
                        oleCmd.ExecuteNonQuery()
                        ' Continue While reruns the SELECT from the start, so the new columns are
                        ' read through a fresh reader.
                        Continue While
                    End Try
                    ziel.FIRsqlsvr = CheckDBNull(oleReader("FIRsqlsvr"), enumObjectType.StrType)
                Else
                    ' No row with this key: the result is Nothing rather than an empty object.
                    ziel = Nothing
                End If
                oleReader.Close()
            Catch ex As Exception
                ' Any other failure, including one from the upgrade statements inside the inner
                ' Catch, shows a message and returns Nothing.
                MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_FIRMA")
                Return Nothing
            End Try
            Exit While
        End While

        Return ziel

    End Function

    ''' <summary>
    ''' Appends one positional parameter in order of addition; Nothing is bound as an empty string,
    ''' so no text column receives a null through this path.
    ''' </summary>
    Private Shared Sub AddText(ByVal cmd As OleDbCommand, ByVal value As String)
        cmd.Parameters.Add("?", OleDbType.VarWChar).Value = If(value, String.Empty)
    End Sub

    ''' <summary>
    ''' Turns every double quote in each text field into a single quote, for example A"B becomes
    ''' A'B, changing the passed object in place and returning it; the parameter is untyped, so the
    ''' fields are reached by late binding.
    ''' </summary>
    Private Function Replace_Az(ByVal mFIRMA) As FIRMA

        mFIRMA.FIRname1 = Replace(mFIRMA.FIRname1, """", "'")
        mFIRMA.FIRname2 = Replace(mFIRMA.FIRname2, """", "'")
        mFIRMA.FIRland = Replace(mFIRMA.FIRland, """", "'")
        mFIRMA.FIRplz = Replace(mFIRMA.FIRplz, """", "'")
        mFIRMA.FIRort = Replace(mFIRMA.FIRort, """", "'")
        mFIRMA.FIRuidnr = Replace(mFIRMA.FIRuidnr, """", "'")
        mFIRMA.FIRdir_db = Replace(mFIRMA.FIRdir_db, """", "'")
        mFIRMA.FIRdir_dokvl = Replace(mFIRMA.FIRdir_dokvl, """", "'")
        mFIRMA.FIRdir_dokabl = Replace(mFIRMA.FIRdir_dokabl, """", "'")
        mFIRMA.FIRloek = Replace(mFIRMA.FIRloek, """", "'")
        mFIRMA.FIRaeuser = Replace(mFIRMA.FIRaeuser, """", "'")
        mFIRMA.FIReruser = Replace(mFIRMA.FIReruser, """", "'")
        mFIRMA.FIRsql = Replace(mFIRMA.FIRsql, """", "'")
        mFIRMA.FIRsqlsvr = Replace(mFIRMA.FIRsqlsvr, """", "'")

        Return mFIRMA

    End Function

#Region "Properties"

    ''' <summary>
    ''' Plain get/set wrappers over the backing fields; none of them validates or converts values.
    ''' </summary>
    Public Property FIRRid() As Long
        Get
            Return mFIRRid
        End Get
        Set(ByVal Value As Long)
            mFIRRid = Value
        End Set
    End Property

    Public Property FIRname1() As String
        Get
            Return mFIRname1
        End Get
        Set(ByVal Value As String)
            mFIRname1 = Value
        End Set
    End Property

    Public Property FIRname2() As String
        Get
            Return mFIRname2
        End Get
        Set(ByVal Value As String)
            mFIRname2 = Value
        End Set
    End Property

    Public Property FIRland() As String
        Get
            Return mFIRland
        End Get
        Set(ByVal Value As String)
            mFIRland = Value
        End Set
    End Property

    Public Property FIRplz() As String
        Get
            Return mFIRplz
        End Get
        Set(ByVal Value As String)
            mFIRplz = Value
        End Set
    End Property

    Public Property FIRort() As String
        Get
            Return mFIRort
        End Get
        Set(ByVal Value As String)
            mFIRort = Value
        End Set
    End Property

    Public Property FIRuidnr() As String
        Get
            Return mFIRuidnr
        End Get
        Set(ByVal Value As String)
            mFIRuidnr = Value
        End Set
    End Property

    Public Property FIRdir_db() As String
        Get
            Return mFIRdir_db
        End Get
        Set(ByVal Value As String)
            mFIRdir_db = Value
        End Set
    End Property

    Public Property FIRdir_dokvl() As String
        Get
            Return mFIRdir_dokvl
        End Get
        Set(ByVal Value As String)
            mFIRdir_dokvl = Value
        End Set
    End Property

    Public Property FIRdir_dokabl() As String
        Get
            Return mFIRdir_dokabl
        End Get
        Set(ByVal Value As String)
            mFIRdir_dokabl = Value
        End Set
    End Property

    Public Property FIRloek() As String
        Get
            Return mFIRloek
        End Get
        Set(ByVal Value As String)
            mFIRloek = Value
        End Set
    End Property

    Public Property FIRaeda() As DateTime
        Get
            Return mFIRaeda
        End Get
        Set(ByVal Value As DateTime)
            mFIRaeda = Value
        End Set
    End Property

    Public Property FIRaeuser() As String
        Get
            Return mFIRaeuser
        End Get
        Set(ByVal Value As String)
            mFIRaeuser = Value
        End Set
    End Property

    Public Property FIRerda() As DateTime
        Get
            Return mFIRerda
        End Get
        Set(ByVal Value As DateTime)
            mFIRerda = Value
        End Set
    End Property

    Public Property FIReruser() As String
        Get
            Return mFIReruser
        End Get
        Set(ByVal Value As String)
            mFIReruser = Value
        End Set
    End Property

    ''' <summary>
    ''' FIRsql and FIRsqlsvr are the columns Read_FIRMA adds to tables that lack them, as CHAR(1)
    ''' and CHAR(100).
    ''' </summary>
    Public Property FIRsql() As String
        Get
            Return mFIRsql
        End Get
        Set(ByVal Value As String)
            mFIRsql = Value
        End Set
    End Property
    ''' <summary>
    ''' Insert_FIRMA and Update_FIRMA trim this value before storing it.
    ''' </summary>
    Public Property FIRsqlsvr() As String
        Get
            Return mFIRsqlsvr
        End Get
        Set(ByVal Value As String)
            mFIRsqlsvr = Value
        End Set
    End Property

#End Region

End Class
