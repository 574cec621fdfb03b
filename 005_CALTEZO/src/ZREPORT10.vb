' Holds one row of the ZREPORT10 table in nine private fields exposed as properties, and also
' carries the table's write operations. Insert_ZREPORT10 takes a filled instance and first passes
' it through Replace_Az, which swaps double quotes for single quotes. It then binds the values to
' a parameterized INSERT and runs it on the shared connection gCnn through OleCommand.
' Delete_ZREPORT10 empties the whole table. Both methods report failures in a message box and
' return False instead of throwing, so callers must check the Boolean.
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Insert_ZREPORT10 writes only the instance passed to it, never the fields of the object it is
''' called on, so one object can serve as both record and writer.
''' </summary>
Public Class ZREPORT10
    Private mBenutzer As String
    Private mProjektnr As Long
    Private mProjektcode As String
    Private mProjekt As String
    Private mDatum As Date
    Private mVerteiler As String
    Private mBezeichnung As String
    Private mMemotext As String
    Private mFaellig As Date

    Public Function Delete_ZREPORT10() As Boolean
        On Error GoTo Err_
        Dim _sql As String
        ' With no WHERE clause, every row of ZREPORT10 is removed regardless of user or project.
        _sql = "DELETE FROM ZREPORT10"
        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(_sql, gCnn)
        ' When OleCommand returns False, the function exits with its default return value of
        ' False.
        If OleCommand(cmd, "ZREPORT10") = False Then Exit Function
        Delete_ZREPORT10 = True

Exit_:
        Exit Function
Err_:
        MsgBox("" & Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_ZREPORT10")
        Delete_ZREPORT10 = False
        Resume Exit_

    End Function

    Public Function Insert_ZREPORT10(ByVal mZREPORT10 As ZREPORT10) As Boolean
        On Error GoTo Err_

        ' Replace_Az changes the passed object itself, so the caller sees the quote replacements
        ' afterward and its return value is not needed; Benutzer is not changed.
        Replace_Az(mZREPORT10)

        Dim _sql As String
        ' OleDb binds ? placeholders by position, not by the @ names, so the AddWithValue calls
        ' below must keep this exact column order.
        _sql = "INSERT INTO ZREPORT10 (Benutzer, Projektnr, Projektcode, Projekt, Datum, Verteiler, Bezeichnung, Memotext, Faellig) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)"
        Dim cmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(_sql, gCnn)
        ' If(x, "") turns Nothing into an empty string, so string properties that were never set
        ' are written as empty text.
        cmd.Parameters.AddWithValue("@Benutzer", If(mZREPORT10.Benutzer, ""))
        ' The number and the two dates are bound as text from CStr, so their stored form follows
        ' CStr's current-culture formatting.
        cmd.Parameters.AddWithValue("@Projektnr", CStr(mZREPORT10.Projektnr))
        cmd.Parameters.AddWithValue("@Projektcode", If(mZREPORT10.Projektcode, ""))
        cmd.Parameters.AddWithValue("@Projekt", If(mZREPORT10.Projekt, ""))
        cmd.Parameters.AddWithValue("@Datum", CStr(mZREPORT10.Datum))
        cmd.Parameters.AddWithValue("@Verteiler", If(mZREPORT10.Verteiler, ""))
        cmd.Parameters.AddWithValue("@Bezeichnung", If(mZREPORT10.Bezeichnung, ""))
        cmd.Parameters.AddWithValue("@Memotext", If(mZREPORT10.Memotext, ""))
        cmd.Parameters.AddWithValue("@Faellig", CStr(mZREPORT10.Faellig))
        If OleCommand(cmd, "ZREPORT10") = False Then Exit Function
        Insert_ZREPORT10 = True

Exit_:
        Exit Function
Err_:
        ' A duplicate-key failure gets its own message, and the return value stays at its default
        ' of False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert ZREPORT10")
            Resume Exit_
        End If
        MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert ZREPORT10")
        Insert_ZREPORT10 = False
        Resume Exit_

    End Function

    ''' <summary>
    ''' For example, a Projekt value of Hall "A" becomes Hall 'A'.
    ''' </summary>
    Private Function Replace_Az(ByVal mZREPORT10 As ZREPORT10) As ZREPORT10
        mZREPORT10.Projektcode = Replace(mZREPORT10.Projektcode, """", "'")
        mZREPORT10.Projekt = Replace(mZREPORT10.Projekt, """", "'")
        mZREPORT10.Verteiler = Replace(mZREPORT10.Verteiler, """", "'")
        mZREPORT10.Bezeichnung = Replace(mZREPORT10.Bezeichnung, """", "'")
        mZREPORT10.Memotext = Replace(mZREPORT10.Memotext, """", "'")
        Replace_Az = mZREPORT10
    End Function

    Public Property Benutzer() As String
        Get
            Benutzer = mBenutzer
        End Get
        Set(ByVal Value As String)
            mBenutzer = Value
        End Set
    End Property

    Public Property Projektnr() As Long
        Get
            Projektnr = mProjektnr
        End Get
        Set(ByVal Value As Long)
            mProjektnr = Value
        End Set
    End Property

    Public Property Projektcode() As String
        Get
            Projektcode = mProjektcode
        End Get
        Set(ByVal Value As String)
            mProjektcode = Value
        End Set
    End Property

    Public Property Projekt() As String
        Get
            Projekt = mProjekt
        End Get
        Set(ByVal Value As String)
            mProjekt = Value
        End Set
    End Property

    Public Property Verteiler() As String
        Get
            Verteiler = mVerteiler
        End Get
        Set(ByVal Value As String)
            mVerteiler = Value
        End Set
    End Property

    Public Property Datum() As Date
        Get
            Datum = mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property

    Public Property Bezeichnung() As String
        Get
            Bezeichnung = mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Value
        End Set
    End Property

    Public Property Memotext() As String
        Get
            Memotext = mMemotext
        End Get
        Set(ByVal Value As String)
            mMemotext = Value
        End Set
    End Property

    Public Property Faellig() As Date
        Get
            Faellig = mFaellig
        End Get
        Set(ByVal Value As Date)
            mFaellig = Value
        End Set
    End Property

End Class
