' Writes and reads program log rows in the PGMLOG table over the shared OleDb connection gCnn.
' PGMLOG holds one row's user, time, function and entry text, and its Insert_PGMLOG writes the
' values of the object passed to it. PGMLOGListe loads the matching rows into a sorted list keyed
' by a running count starting at 1. Callers run Load_PGMLOG_Liste first, then fetch entries with
' Get_PGMLOG from 1 up to Count_PGMLOG. Errors are shown in a message box, not raised to the
' caller.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class PGMLOG
    Private mLOGuser As String
    Private mLOGtime As Date
    Private mLOGfunction As String
    Private mLOGentry As String

    ''' <summary>
    ''' mPGMLOG is untyped, so its properties are read late-bound; appending an empty string turns a
    ''' Nothing text into an empty one before it is bound.
    ''' </summary>
    Public Function Insert_PGMLOG(ByVal mPGMLOG) As Boolean
        '08-04-19  erstellt
        '========================================================================================
        Dim cmd As OleDb.OleDbCommand
        Dim sql As String

        Try
            sql = "INSERT INTO PGMLOG (LOGuser, LOGtime, LOGfunction, LOGentry)" & _
                  " VALUES (?, ?, ?, ?) "

            ' OleDb binds the ? placeholders by position, so the parameters must be added in the
            ' same order as the column list.
            cmd = New OleDb.OleDbCommand(sql, gCnn)
            cmd.Parameters.AddWithValue("LOGuser", mPGMLOG.LOGuser & "")
            cmd.Parameters.Add("LOGtime", OleDb.OleDbType.Date).Value = mPGMLOG.LOGtime
            cmd.Parameters.AddWithValue("LOGfunction", mPGMLOG.LOGfunction & "")
            cmd.Parameters.AddWithValue("LOGentry", mPGMLOG.LOGentry & "")
            ' A failure of the insert itself is caught here, so the function returns True and the
            ' outer handler only sees errors raised while building the command.
            Try : cmd.ExecuteNonQuery()
            Catch

            End Try
            Insert_PGMLOG = True
        Catch ex As Exception
            ' When DupKeyError reports the message as a duplicate key, the user gets the
            ' duplicate-record text; any other error shows its number and description.
            If DupKeyError(ex.Message) = True Then
                MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert PGMLOG")
                Insert_PGMLOG = False
            Else
                MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert PGMLOG")
                Insert_PGMLOG = False
            End If
        End Try

    End Function

    Public Property LOGuser() As String
        Get
            Return (mLOGuser)
        End Get
        Set(ByVal Value As String)
            mLOGuser = Value
        End Set
    End Property

    Public Property LOGtime() As Date
        Get
            Return (mLOGtime)
        End Get
        Set(ByVal Value As Date)
            mLOGtime = Value
        End Set
    End Property

    Public Property LOGfunction() As String
        Get
            Return (mLOGfunction)
        End Get
        Set(ByVal Value As String)
            mLOGfunction = Value
        End Set
    End Property

    Public Property LOGentry() As String
        Get
            Return (mLOGentry)
        End Get
        Set(ByVal Value As String)
            mLOGentry = Value
        End Set
    End Property
End Class

Public Class PGMLOGListe
    Private lstPGMLOG As New SortedList

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub Load_PGMLOG_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        '08-04-19
        '============================================================================================
        Dim sql As String
        Dim nPGMLOG As PGMLOG
        Dim lngCount As Long
        Dim cmd As OleDb.OleDbCommand
        Dim rd As OleDb.OleDbDataReader

        ' The list is emptied before the query runs, so an error leaves only the rows read before
        ' it.
        lstPGMLOG.Clear()

        On Error GoTo Load_PGMLOG_Err
        ' gSQLlimit goes between SELECT and *, for example TOP 50, and gSQLwhere is appended
        ' verbatim, so it must bring its own WHERE keyword.
        sql = "SELECT " & gSQLlimit & " * FROM PGMLOG " & gSQLwhere
        cmd = New OleDb.OleDbCommand(sql, gCnn)
        rd = cmd.ExecuteReader
        While rd.Read()
            ' Keys run 1, 2, 3 in reader order, so the sorted list keeps the order the rows were
            ' read.
            lngCount = lngCount + 1
            nPGMLOG = New PGMLOG
            nPGMLOG.LOGuser = CheckDBNull(rd.Item("LOGuser"), enumObjectType.StrType)
            nPGMLOG.LOGtime = CheckDBNull(rd.Item("LOGtime"), enumObjectType.DateType)
            nPGMLOG.LOGfunction = CheckDBNull(rd.Item("LOGfunction"), enumObjectType.StrType)
            nPGMLOG.LOGentry = CheckDBNull(rd.Item("LOGentry"), enumObjectType.StrType)

            lstPGMLOG.Add(lngCount, nPGMLOG)

        End While
        rd.Close()
        Exit Sub

Load_PGMLOG_Err:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_PGMLOG")
    End Sub


    Public Function Get_PGMLOG(ByVal mIndex As Long) As PGMLOG
        '08-04-19
        '=====================================================================================
        Try
            ' A key that was not loaded yields Nothing.
            Get_PGMLOG = lstPGMLOG(mIndex)
        Catch
            Get_PGMLOG = Nothing
        End Try
    End Function

    ''' <summary>
    ''' This is the number of rows from the last load and also the highest valid index for
    ''' Get_PGMLOG; assigning to it has no effect.
    ''' </summary>
    Property Count_PGMLOG() As Long
        Get
            Return lstPGMLOG.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property
End Class
