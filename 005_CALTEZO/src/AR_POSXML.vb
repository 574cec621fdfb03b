' Maps one row of table AR_POSXML, keyed by the pair ARXarechnungsnr and ARXarechnungspos, onto an
' object with five properties, and inserts, reads and deletes such rows over the shared connection
' gCnn. Insert and delete take a filled record object and use its properties as values. Read
' builds a new instance from the key pair. Errors are shown in a message box and returned as False
' or Nothing instead of being thrown.
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class AR_POSXML
    ''' <summary>
    ''' Together with mARXarechnungspos this forms the row key that read and delete match on.
    ''' </summary>
    Private mARXarechnungsnr As Long
    Private mARXarechnungspos As Long
    Private mARXtext As String
    Private mARXnetto As Decimal
    Private mARXmwstp As Decimal

    ''' <summary>
    ''' mAR_POSXML is untyped, so its members are bound at run time. The row is chosen by its two
    ''' key properties, and the result of OleCommand alone decides whether True is returned.
    ''' </summary>
    Public Function Delete_AR_POSXML(ByVal mAR_POSXML) As Boolean

        'Löschen eines Satzes
        On Error GoTo L0
        Dim strSQL As String
        Dim oAR_POSXML As OleDbCommand

        strSQL = "DELETE FROM AR_POSXML WHERE ARXarechnungsnr = " & mAR_POSXML.ARXarechnungsnr & " AND ARXarechnungspos = " & mAR_POSXML.ARXarechnungspos
        oAR_POSXML = New OleDbCommand(strSQL, gCnn)

        If OleCommand(oAR_POSXML, "AR_POSXML") = False Then Return False
        Delete_AR_POSXML = True
        Exit Function
L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_AR_POSXML")
        Delete_AR_POSXML = False
    End Function

    Public Function Insert_AR_POSXML(ByVal mAR_POSXML) As Boolean
        On Error GoTo L0

        ' Runs before the parameters are built so the stored text carries the replaced quotes. The
        ' change is made on the caller's own object, not on a copy.
        Replace_Az(mAR_POSXML)
        Dim strSQL As String
        Dim oAR_POSXML As OleDbCommand

        ' OleDb binds the ? placeholders by position, not by name, so the AddWithValue calls below
        ' must follow the column order of this list.
        strSQL = "INSERT INTO AR_POSXML " _
            & "(ARXarechnungsnr, ARXarechnungspos, ARXtext, ARXnetto, ARXmwstp) " _
            & "VALUES (?, ?, ?, ?, ?)"

        oAR_POSXML = New OleDbCommand(strSQL, gCnn)
        oAR_POSXML.Parameters.AddWithValue("@ARXarechnungsnr", CLng(mAR_POSXML.ARXarechnungsnr))
        oAR_POSXML.Parameters.AddWithValue("@ARXarechnungspos", CLng(mAR_POSXML.ARXarechnungspos))
        ' Appending an empty string keeps the parameter a non-null String even when ARXtext is
        ' Nothing.
        oAR_POSXML.Parameters.AddWithValue("@ARXtext", CStr(mAR_POSXML.ARXtext) & "")
        oAR_POSXML.Parameters.AddWithValue("@ARXnetto", CDec(mAR_POSXML.ARXnetto))
        oAR_POSXML.Parameters.AddWithValue("@ARXmwstp", CDec(mAR_POSXML.ARXmwstp))
        If OleCommand(oAR_POSXML, "AR_POSXML") = False Then Return False
        Insert_AR_POSXML = True
        Exit Function
L0:
        ' A duplicate of the key pair gets its own message, and any other error shows its number
        ' and description. Both cases return False.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert AR_POSXML")
            Return False
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert AR_POSXML")
            Return False
        End If
    End Function

    Public Function Read_AR_POSXML(ByVal nARXarechnungsnr As Long, ByVal nARXarechnungspos As Long) As AR_POSXML
        Dim strSQL As String
        Dim oAR_POSXML As OleDbCommand
        Dim rAR_POSXML As OleDbDataReader

        Dim mAR_POSXML As New AR_POSXML
        On Error GoTo L0

        strSQL = "SELECT * FROM AR_POSXML WHERE ARXarechnungsnr = " & nARXarechnungsnr & " AND ARXarechnungspos = " & nARXarechnungspos

        oAR_POSXML = New OleDbCommand(strSQL, gCnn)
        rAR_POSXML = oAR_POSXML.ExecuteReader()
        ' Only the first matching row is read, and HasRows then separates found from not found.
        rAR_POSXML.Read()

        If rAR_POSXML.HasRows Then
            mAR_POSXML.ARXarechnungsnr = CheckDBNull(rAR_POSXML("ARXarechnungsnr"), enumObjectType.StrType)
            mAR_POSXML.ARXarechnungspos = CheckDBNull(rAR_POSXML("ARXarechnungspos"), enumObjectType.StrType)
            mAR_POSXML.ARXtext = CheckDBNull(rAR_POSXML("ARXtext"), enumObjectType.StrType)
            mAR_POSXML.ARXnetto = CheckDBNull(rAR_POSXML("ARXnetto"), enumObjectType.CurType)
            mAR_POSXML.ARXmwstp = CheckDBNull(rAR_POSXML("ARXmwstp"), enumObjectType.CurType)
        Else
            ' A missing row yields Nothing, the same value as the error path, so callers see both
            ' cases alike.
            mAR_POSXML = Nothing
        End If
        ' Closed before returning because the reader would otherwise keep the connection busy for
        ' the next command.
        rAR_POSXML.Close()

        Return mAR_POSXML

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_AR_POSXML")
        Return Nothing

    End Function

    Private Function Replace_Az(ByVal mAR_POSXML) As AR_POSXML

        ' Each double quote becomes a single quote, so a text such as 5" pipe is stored as 5'
        ' pipe.
        mAR_POSXML.ARXtext = Replace(mAR_POSXML.ARXtext, Chr(34), "'")
        Return mAR_POSXML

    End Function
    Public Property ARXarechnungsnr() As Long
        Get
            ARXarechnungsnr = mARXarechnungsnr
        End Get
        Set(ByVal Value As Long)
            mARXarechnungsnr = Value
        End Set
    End Property

    Public Property ARXarechnungspos() As Long
        Get
            ARXarechnungspos = mARXarechnungspos
        End Get
        Set(ByVal Value As Long)
            mARXarechnungspos = Value
        End Set
    End Property

    Public Property ARXtext() As String
        Get
            ARXtext = mARXtext
        End Get
        Set(ByVal Value As String)
            mARXtext = Value
        End Set
    End Property

    Public Property ARXnetto() As Decimal
        Get
            ARXnetto = mARXnetto
        End Get
        Set(ByVal Value As Decimal)
            mARXnetto = Value
        End Set
    End Property

    Public Property ARXmwstp() As Decimal
        Get
            ARXmwstp = mARXmwstp
        End Get
        Set(ByVal Value As Decimal)
            mARXmwstp = Value
        End Set
    End Property
End Class
