' Holds one user's right on a project and reads and writes such rows in PROJEKT_USR through the
' shared connection gCnn. Instance methods delete, insert or read single rows. The shared methods
' rebuild rights in bulk from PROJEKT and BENUTZER_BER, granting '*' to each user whose area
' matches a project's area, and project number 0 holds a user's general row. Apart from
' Gen_PROJEKT_USR, which swallows errors, failures are shown in a message box and returned as
' False or Nothing.
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class PROJEKT_USR
#Region "Eigenschaften"
    Private mPJUprojektnr As Long
    Public Property PJUprojektnr() As Long
        Get
            Return mPJUprojektnr
        End Get
        Set(ByVal Value As Long)
            mPJUprojektnr = Value
        End Set
    End Property

    Private mPJUbenutzer As String
    Public Property PJUbenutzer() As String
        Get
            Return mPJUbenutzer
        End Get
        Set(ByVal Value As String)
            mPJUbenutzer = Value
        End Set
    End Property

    Private mPJUberechtigung As String
    Public Property PJUberechtigung() As String
        Get
            Return mPJUberechtigung
        End Get
        Set(ByVal Value As String)
            mPJUberechtigung = Value
        End Set
    End Property

    ''' <summary>
    ''' This and _PJkurzzeichen are filled only by PROJEKT_USRListe from its join with PROJEKT; the
    ''' database methods of this class neither set nor store them.
    ''' </summary>
    Private m_PJname As String
    Public Property _PJname() As String
        Get
            Return m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property

    Private m_PJkurzzeichen As String
    Public Property _PJkurzzeichen() As String
        Get
            Return m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property


#End Region

#Region "Datenbankzugriff"
    Public Function Delete_PROJEKT_USR(ByVal mPROJEKT_USR As PROJEKT_USR) As Boolean
        Dim strSQL As String
        Dim cmdSQL As OleDbCommand

        On Error GoTo Err_Delete_PROJEKT_USR

        ' The project number is concatenated into the SQL, while the user goes in as a positional
        ' ? parameter. OleDb binds by order, so the AddWithValue name is only a label, and a user
        ' of Nothing becomes an empty string.
        strSQL = "DELETE FROM PROJEKT_USR " & _
            "WHERE PJUprojektnr = " & mPROJEKT_USR.PJUprojektnr & " AND PJUbenutzer = ?"
        cmdSQL = New OleDbCommand(strSQL, gCnn)
        cmdSQL.Parameters.AddWithValue("@PJUbenutzer", If(mPROJEKT_USR.PJUbenutzer, ""))
        ' A False from OleCommand is passed on; only an exception reaches the handler below.
        If OleCommand(cmdSQL, "PROJEKT_USR") = False Then Return False

        Return True

Err_Delete_PROJEKT_USR:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_PROJEKT_USR")
        Return False
    End Function

    Public Function Insert_PROJEKT_USR(ByVal mPROJEKT_USR As PROJEKT_USR) As Boolean
        On Error GoTo Err_Insert_PROJEKT_USR

        ' Replace_Az takes an untyped parameter, so its property access is late bound. It rewrites
        ' the caller's own object, and double quotes become single quotes before the values are
        ' bound.
        Replace_Az(mPROJEKT_USR)

        Dim strSQL As String = "INSERT INTO PROJEKT_USR (PJUprojektnr, PJUbenutzer, PJUberechtigung) " & _
            "VALUES (?, ?, ?)"
        Dim cmdSQL As OleDbCommand = New OleDbCommand(strSQL, gCnn)
        ' Parameters are added in the order of the three ? placeholders.
        cmdSQL.Parameters.AddWithValue("@PJUprojektnr", mPROJEKT_USR.PJUprojektnr)
        cmdSQL.Parameters.AddWithValue("@PJUbenutzer", If(mPROJEKT_USR.PJUbenutzer, ""))
        cmdSQL.Parameters.AddWithValue("@PJUberechtigung", If(mPROJEKT_USR.PJUberechtigung, ""))
        If OleCommand(cmdSQL, "PROJEKT_USR") = False Then Return False

        Return True

Err_Insert_PROJEKT_USR:
        ' DupKeyError reads the error text to tell a duplicate-key failure from other errors and
        ' picks the message.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert PROJEKT_USR")
        Else
            MsgBox("Fehler: " & CStr(Err.Number) & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert PROJEKT_USR")
        End If
        Return False
    End Function

    Public Function Read_PROJEKT_USR(ByVal nPJUprojektnr As Long) As PROJEKT_USR
        Dim ReadObject As New PROJEKT_USR

        On Error GoTo Err_Read_PROJEKT_USR

        Dim strSQL As String = "SELECT * " & _
            "FROM PROJEKT_USR " & _
            "WHERE PJUprojektnr = " & nPJUprojektnr
        Dim cmdSQL As New OleDbCommand(strSQL, gCnn)
        Dim drgo As OleDbDataReader = cmdSQL.ExecuteReader()
        ' Only the first matching row is read; when several users hold rights on the project, the
        ' one returned depends on the order the database delivers them.
        drgo.Read()

        If drgo.HasRows Then
            ReadObject.PJUprojektnr = CheckDBNull(drgo("PJUprojektnr"), enumObjectType.eLong)
            ReadObject.PJUbenutzer = CheckDBNull(drgo("PJUbenutzer"), enumObjectType.eString)
            ReadObject.PJUberechtigung = CheckDBNull(drgo("PJUberechtigung"), enumObjectType.eString)
        Else
            ' Nothing here means no row; the error path also returns Nothing, so callers tell them
            ' apart only by the message box.
            ReadObject = Nothing
        End If

        drgo.Close()

        Return ReadObject

Err_Read_PROJEKT_USR:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_PROJEKT_USR")
        Return Nothing
    End Function

    Private Function Replace_Az(ByVal mPROJEKT_USR) As PROJEKT_USR
        mPROJEKT_USR.PJUbenutzer = Replace(mPROJEKT_USR.PJUbenutzer, Chr(34), "'")
        mPROJEKT_USR.PJUberechtigung = Replace(mPROJEKT_USR.PJUberechtigung, Chr(34), "'")
        Return mPROJEKT_USR
    End Function
    Public Shared Function Gen_PROJEKT_USR_PJ(ByVal nProjektnr As Long) As Boolean
        ' Project 0 is skipped because the first DELETE would otherwise remove every user's
        ' general '*' row, which Gen_PROJEKT_USR stores under project 0.
        If nProjektnr = 0 Then Return True

        'Projektberechtiung löschen
        On Error GoTo Err_Gen_PROJEKT_USR_PJ
        ' Three steps run in order: drop the project's '*' rows, drop empty-right rows of area
        ' users, then insert '*' rows. A False from any step returns at once, leaving earlier
        ' steps applied.
        Dim strSQL As String = "DELETE FROM PROJEKT_USR " & _
            "WHERE PJUprojektnr = " & nProjektnr & " AND PJUberechtigung = '*'"
        Dim cmdSQL As New OleDbCommand(strSQL, gCnn)
        If OleCommand(cmdSQL, "PROJEKT_USR") = False Then Return False

        'Projektberechtigung für SUPERUSER einfügen
        strSQL = "DELETE PROJEKT_USR FROM PROJEKT INNER JOIN BENUTZER_BER " & _
            "on PROJEKT.PJbereich = BENUTZER_BER.USBbereich INNER JOIN PROJEKT_USR " & _
            "on PROJEKT.PJprojektnr = PROJEKT_USR.PJUprojektnr AND PROJEKT_USR.PJUbenutzer = BENUTZER_BER.USBbenutzer WHERE PROJEKT.PJprojektnr = " & nProjektnr & " AND PJUberechtigung=''"
        ' The statement above removes the project's rows with an empty right for those users
        ' who are assigned to the project's area in BENUTZER_BER.
        cmdSQL = New OleDbCommand(strSQL, gCnn)
        If OleCommand(cmdSQL, "PROJEKT_USR") = False Then Return False

        ' Inserts one '*' row per BENUTZER_BER user whose area equals the project's PJbereich. For
        ' example, project 7 in area A, with users X and Y listed for A, yields (X,7,'*') and
        ' (Y,7,'*').
        strSQL = "INSERT INTO PROJEKT_USR (PJUbenutzer, PJUprojektnr, PJUberechtigung) " & _
        "SELECT USBbenutzer, PJprojektnr,'*' " & _
        "FROM PROJEKT INNER JOIN BENUTZER_BER on PROJEKT.PJbereich = BENUTZER_BER.USBbereich " & _
        "WHERE PROJEKT.PJprojektnr = " & nProjektnr
        cmdSQL = New OleDbCommand(strSQL, gCnn)
        If OleCommand(cmdSQL, "PROJEKT_USR") = False Then Return False
        Return True

Err_Gen_PROJEKT_USR_PJ:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Gen_PROJEKT_USR")
        Return False
    End Function
    Public Shared Function Del_PROJEKT_USR(ByVal nBenutzer As String) As Boolean
        On Error GoTo Err_Gen_PROJEKT_USR
        ' Removes the user's rows for every project in any of the user's areas plus the general
        ' project-0 row; rows for other projects stay. The same name fills both ? placeholders.
        Dim strSQL As String = "DELETE FROM PROJEKT_USR " & _
                               "WHERE (PJUprojektnr = ANY(SELECT PJprojektnr FROM PROJEKT INNER JOIN BENUTZER_BER " & _
                               "on PROJEKT.PJbereich = BENUTZER_BER.USBbereich WHERE BENUTZER_BER.USBbenutzer=?) or PJUprojektnr = 0) AND PJUbenutzer = ?"
        Dim cmdSQL As New OleDbCommand(strSQL, gCnn)
        cmdSQL.Parameters.AddWithValue("@USBbenutzer", If(nBenutzer, ""))
        cmdSQL.Parameters.AddWithValue("@PJUbenutzer", If(nBenutzer, ""))
        If OleCommand(cmdSQL, "PROJEKT_USR") = False Then Return False
        Return True

Err_Gen_PROJEKT_USR:
        MsgBox(CStr(Err.Number) & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Del_PROJEKT_USR")
        Return False
    End Function
    ''' <summary>
    ''' Rebuilds one user's rights in three steps: delete rows for projects in the user's areas,
    ''' insert '*' for each of them, then add the general project-0 row. Each step ignores both
    ''' OleCommand's result and any exception, so a failure does not stop later steps and the
    ''' function always returns True.
    ''' </summary>
    Public Shared Function Gen_PROJEKT_USR(ByVal nBenutzer As String) As Boolean
        'Berechtigungen löschen
        Dim strSQL As String = "DELETE FROM PROJEKT_USR " & _
                               "WHERE PJUprojektnr = ANY(SELECT PJprojektnr FROM PROJEKT INNER JOIN BENUTZER_BER " & _
                               "on PROJEKT.PJbereich = BENUTZER_BER.USBbereich WHERE BENUTZER_BER.USBbenutzer=?) AND PJUbenutzer = ?"
        Dim cmdSQL As New OleDbCommand(strSQL, gCnn)
        cmdSQL.Parameters.AddWithValue("@USBbenutzer", If(nBenutzer, ""))
        cmdSQL.Parameters.AddWithValue("@PJUbenutzer", If(nBenutzer, ""))
        Try
            OleCommand(cmdSQL, "PROJEKT_USR")
        Catch
        End Try

        'Berechtigung je nach Bereichszugehörigkeit erzeugen
        strSQL = "INSERT INTO PROJEKT_USR (PJUbenutzer, PJUprojektnr, PJUberechtigung) " & _
        "SELECT USBbenutzer, PJprojektnr,'*' " & _
        "FROM BENUTZER_BER INNER JOIN PROJEKT on BENUTZER_BER.USBbereich = PROJEKT.PJbereich " & _
        "WHERE BENUTZER_BER.USBbenutzer=?"
        cmdSQL = New OleDbCommand(strSQL, gCnn)
        cmdSQL.Parameters.AddWithValue("@USBbenutzer", If(nBenutzer, ""))
        Try
            OleCommand(cmdSQL, "PROJEKT_USR")
        Catch
        End Try

        'Allgemeine Berechtigung erzeugen
        strSQL = "INSERT INTO PROJEKT_USR (PJUbenutzer, PJUprojektnr, PJUberechtigung) " & _
        "VALUES(?,0,'*')"
        ' Unlike Del_PROJEKT_USR, the first DELETE leaves an existing project-0 row in place, so a
        ' repeat call meets that row here, and any exception is hidden by the empty Catch.
        cmdSQL = New OleDbCommand(strSQL, gCnn)
        cmdSQL.Parameters.AddWithValue("@PJUbenutzer", If(nBenutzer, ""))
        Try
            OleCommand(cmdSQL, "PROJEKT_USR")
        Catch
        End Try

        Return True
    End Function
#End Region

End Class
