Option Strict Off
Option Explicit On

Imports System.Math
Imports System.String
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Holds one row of the VPI table as four strings and carries the delete, update, insert and read
''' methods for that table, all run on the shared connection gCnn. Delete, update and insert work on
''' the object passed in, not on Me, and read returns a new object, so any instance can act for any
''' row.
''' </summary>
Public Class VPI

    ''' <summary>
    ''' VPIguid is the key: Delete_VPI, Update_VPI and Read_VPI all select their row by it.
    ''' </summary>
    Private mVPIguid As String                                        'KEY
    Private mVPIname As String
    Private mVPImatchcode As String
    Private mVPIimportid As String
    Public Property VPIguid() As String
        Get
            VPIguid = mVPIguid
        End Get
        Set(ByVal Value As String)
            mVPIguid = Value
        End Set
    End Property
    Public Property VPIname() As String
        Get
            VPIname = mVPIname
        End Get
        Set(ByVal Value As String)
            mVPIname = Value
        End Set
    End Property
    Public Property VPImatchcode() As String
        Get
            VPImatchcode = mVPImatchcode
        End Get
        Set(ByVal Value As String)
            mVPImatchcode = Value
        End Set
    End Property
    Public Property VPIimportid() As String
        Get
            VPIimportid = mVPIimportid
        End Get
        Set(ByVal Value As String)
            mVPIimportid = Value
        End Set
    End Property


    ''' <summary>
    ''' Removes every row whose VPIguid equals the passed object's key. It returns False, after a
    ''' message box, when OleCommand returns False or a runtime error is raised.
    ''' </summary>
    Public Function Delete_VPI(mVPI As VPI) As Boolean
        Dim mySql As String
        Dim myCmd As OleDb.OleDbCommand

        On Error GoTo Meldung

        ' OLE DB binds ? placeholders by position, not by name, so the order of the AddWithValue
        ' calls must match the order of the ? marks.
        mySql = "DELETE FROM VPI " _
              & "WHERE VPIguid = ?"

        myCmd = New OleDb.OleDbCommand(mySql, gCnn)
        ' If(…, "") sends an empty string when the key is Nothing, so the parameter is never
        ' Nothing.
        myCmd.Parameters.AddWithValue("@VPIguid", If(mVPI.VPIguid, ""))
        If Not OleCommand(myCmd, "VPI") Then
            Delete_VPI = False
            Exit Function
        End If

        Delete_VPI = True
        Exit Function

Meldung:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Delete_VPI")
        Delete_VPI = False
    End Function


    Public Function Update_VPI(mVPI As VPI) As Boolean
        Dim mySql As String
        Dim myCmd As OleDb.OleDbCommand

        On Error GoTo Meldung

        ' SET writes VPIguid with the same value the WHERE clause matches on, so the key itself
        ' cannot be changed through this method.
        mySql = "UPDATE VPI set " _
              & "VPIguid = ?" _
              & ", VPIname = ?" _
              & ", VPImatchcode = ?" _
              & ", VPIimportid = ?" _
              & "  WHERE VPIguid = ?"


        myCmd = New OleDb.OleDbCommand(mySql, gCnn)
        myCmd.Parameters.AddWithValue("@VPIguid", If(mVPI.VPIguid, ""))
        myCmd.Parameters.AddWithValue("@VPIname", If(mVPI.VPIname, ""))
        myCmd.Parameters.AddWithValue("@VPImatchcode", If(mVPI.VPImatchcode, ""))
        myCmd.Parameters.AddWithValue("@VPIimportid", If(mVPI.VPIimportid, ""))
        ' This fifth value fills the WHERE placeholder and must stay last to line up with it.
        myCmd.Parameters.AddWithValue("@WhereVPIguid", If(mVPI.VPIguid, ""))
        If Not OleCommand(myCmd, "VPI") Then
            Update_VPI = False
            Exit Function
        End If

        Update_VPI = True
        Exit Function

Meldung:
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Update VPI")
        Update_VPI = False
    End Function


    ''' <summary>
    ''' mVPI has no declared type, so with Option Strict Off its properties are bound at run time.
    ''' An object without them raises an error that lands in Meldung and returns False.
    ''' </summary>
    Public Function Insert_VPI(mVPI) As Boolean
        Dim mySql As String
        Dim myCmd As OleDb.OleDbCommand

        On Error GoTo Meldung

        mySql = "INSERT INTO VPI (VPIguid, VPIname, VPImatchcode, VPIimportid) " _
              & "VALUES (?, ?, ?, ?)"

        myCmd = New OleDb.OleDbCommand(mySql, gCnn)
        myCmd.Parameters.AddWithValue("@VPIguid", If(mVPI.VPIguid, ""))
        myCmd.Parameters.AddWithValue("@VPIname", If(mVPI.VPIname, ""))
        myCmd.Parameters.AddWithValue("@VPImatchcode", If(mVPI.VPImatchcode, ""))
        myCmd.Parameters.AddWithValue("@VPIimportid", If(mVPI.VPIimportid, ""))
        If Not OleCommand(myCmd, "VPI") Then
            Insert_VPI = False
            Exit Function
        End If

        Insert_VPI = True
        Exit Function

Meldung:
        ' DupKeyError judges from the error text whether the key already exists, so that case gets
        ' its own message. Both branches return False.
        If DupKeyError(Err().Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert VPI")
            Insert_VPI = False
        Else
            MsgBox("Fehler: " & Err().Number & " - " & Err().Description, MsgBoxStyle.Critical, "Fehler in Insert VPI")
            Insert_VPI = False
        End If
    End Function


    ''' <summary>
    ''' Returns a new VPI filled from the first row matching nVPIguid, or Nothing when no row
    ''' matches or an error occurs.
    ''' </summary>
    Public Function Read_VPI(nVPIguid As String) As VPI
        Dim myVPI As New VPI
        Dim mySql As String
        Dim myCmd As OleDb.OleDbCommand
        Dim myReader As OleDb.OleDbDataReader

        On Error GoTo Meldung

        mySql = "SELECT * " _
              & "FROM VPI " _
              & "WHERE VPIguid = ?"

        myCmd = New OleDb.OleDbCommand(mySql, gCnn)
        myCmd.Parameters.AddWithValue("@VPIguid", If(nVPIguid, ""))
        myReader = myCmd.ExecuteReader

        ' Read is called before HasRows is tested. When rows exist it has already moved to the
        ' first one, and any further matching rows are ignored.
        myReader.Read()
        If myReader.HasRows Then
            ' Each column passes through CheckDBNull with StrType before it is assigned to a
            ' string property.
            myVPI.VPIguid = CheckDBNull(myReader("VPIguid"), enumObjectType.StrType)
            myVPI.VPIname = CheckDBNull(myReader("VPIname"), enumObjectType.StrType)
            myVPI.VPImatchcode = CheckDBNull(myReader("VPImatchcode"), enumObjectType.StrType)
            myVPI.VPIimportid = CheckDBNull(myReader("VPIimportid"), enumObjectType.StrType)
        Else
            myVPI = Nothing
        End If
        myReader.Close()


        Read_VPI = myVPI
        Exit Function

Meldung:
        ' Closes a reader left open by the failure before reporting it.
        If myReader IsNot Nothing AndAlso Not myReader.IsClosed Then myReader.Close()
        MsgBox(Err().Number & " " & Err().Description, MsgBoxStyle.Critical, "Fehler in Read_VPI")
        Read_VPI = Nothing
    End Function

End Class
