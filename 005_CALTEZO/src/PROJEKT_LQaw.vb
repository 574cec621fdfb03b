' Holds one PROJEKT_LQaw row, a project number plus eight decimal values PQq1 to PQq8, and carries
' the delete, update, insert and read operations for that table. Each operation takes the record
' as a parameter rather than using the instance it is called on, so any instance, even a blank
' one, can serve as the caller. The write methods build SQL text, run it through OleCommand and
' return True or False. Read_PROJEKT_LQaw returns a filled instance, or Nothing when there is no
' row or a query error occurs. Rows are matched by project number throughout.
Option Strict Off
Option Explicit On

Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class PROJEKT_LQaw

    Private mPQprojektnr As Long
    Private mPQlfd As Long
    Private mPQquartal As Date
    ''' <summary>
    ''' PQq1 to PQq8 map one to one onto the table columns of the same names, which Insert, Update
    ''' and Read all list in the same order.
    ''' </summary>
    Private mPQq1 As Decimal
    Private mPQq2 As Decimal
    Private mPQq3 As Decimal
    Private mPQq4 As Decimal
    Private mPQq5 As Decimal
    Private mPQq6 As Decimal
    Private mPQq7 As Decimal
    Private mPQq8 As Decimal

    Public Function Delete_PROJEKT_LQaw(mPROJEKT_LQaw As PROJEKT_LQaw) As Boolean
        On Error GoTo L0

        Dim cmd As OleDb.OleDbCommand
        Dim SQLstring As String

        ' A project number of 0 or below selects the branch that removes every row of the table.
        If mPROJEKT_LQaw.PQprojektnr > 0 Then
            SQLstring = "DELETE FROM PROJEKT_LQaw" &
                            " WHERE PQprojektnr = " & mPROJEKT_LQaw.PQprojektnr
        Else
            SQLstring = "DELETE FROM PROJEKT_LQaw" 'all
        End If

        cmd = New OleDb.OleDbCommand(SQLstring, gCnn)

        ' OleCommand reports success as a Boolean. A False here is passed on without a message of
        ' its own; only errors raised by this method reach the handler below.
        If Not OleCommand(cmd, "PROJEKT_LQaw") Then
            Delete_PROJEKT_LQaw = False
            Exit Function
        End If

        Delete_PROJEKT_LQaw = True
        Exit Function

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Delete_PROJEKT_LQaw")
        Delete_PROJEKT_LQaw = False
        Exit Function

    End Function

    Public Function Update_PROJEKT_LQaw(mPROJEKT_LQaw As PROJEKT_LQaw) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim SQLstring As String
        Dim RPLQ As New PROJEKT_LQ

        On Error GoTo L0

        ' Each value, the project number included, is wrapped in gAZ on both sides and the
        ' decimals are formatted through StrFld. The WHERE clause uses the project number without
        ' gAZ, and because that same number is also written into the SET list, the row's key stays
        ' the same.
        SQLstring = "UPDATE PROJEKT_LQaw" &
                    " set" &
                    " PQprojektnr = " & gAZ & mPROJEKT_LQaw.PQprojektnr & gAZ & "," &
                    " PQq1 = " & gAZ & StrFld(mPROJEKT_LQaw.PQq1) & gAZ & "," &
                    " PQq2 = " & gAZ & StrFld(mPROJEKT_LQaw.PQq2) & gAZ & "," &
                    " PQq3 = " & gAZ & StrFld(mPROJEKT_LQaw.PQq3) & gAZ & "," &
                    " PQq4 = " & gAZ & StrFld(mPROJEKT_LQaw.PQq4) & gAZ & "," &
                    " PQq5 = " & gAZ & StrFld(mPROJEKT_LQaw.PQq5) & gAZ & "," &
                    " PQq6 = " & gAZ & StrFld(mPROJEKT_LQaw.PQq6) & gAZ & "," &
                    " PQq7 = " & gAZ & StrFld(mPROJEKT_LQaw.PQq7) & gAZ & "," &
                    " PQq8 = " & gAZ & StrFld(mPROJEKT_LQaw.PQq8) & gAZ & "  " &
                    "WHERE PQprojektnr = " & mPROJEKT_LQaw.mPQprojektnr

        cmd = New OleDb.OleDbCommand(SQLstring, gCnn)

        ' A failed command returns False without a message, while a raised error goes to L0 and
        ' shows one.
        If Not OleCommand(cmd, "PROJEKT_LQaw") Then
            Update_PROJEKT_LQaw = False
            Exit Function
        End If

        Update_PROJEKT_LQaw = True
        Exit Function

L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Update PROJEKT_LQaw")
        Update_PROJEKT_LQaw = False

    End Function

    Public Function Insert_PROJEKT_LQaw(mPROJEKT_LQaw As PROJEKT_LQaw) As Boolean
        On Error GoTo L0

        Dim cmd As OleDb.OleDbCommand
        Dim SQLstring As String

        ' The column list and the VALUES list must stay in the same order, because the values are
        ' matched to columns by position only.
        SQLstring = "INSERT INTO PROJEKT_LQaw " &
                    "(PQprojektnr, PQq1, PQq2, PQq3, PQq4, PQq5, PQq6, PQq7, PQq8)" &
                    " VALUES (" &
                    "" & gAZ & mPROJEKT_LQaw.PQprojektnr & gAZ & ", " &
                    "" & gAZ & StrFld(mPROJEKT_LQaw.PQq1) & gAZ & ", " &
                    "" & gAZ & StrFld(mPROJEKT_LQaw.PQq2) & gAZ & ", " &
                    "" & gAZ & StrFld(mPROJEKT_LQaw.PQq3) & gAZ & ", " &
                    "" & gAZ & StrFld(mPROJEKT_LQaw.PQq4) & gAZ & ", " &
                    "" & gAZ & StrFld(mPROJEKT_LQaw.PQq5) & gAZ & ", " &
                    "" & gAZ & StrFld(mPROJEKT_LQaw.PQq6) & gAZ & ", " &
                    "" & gAZ & StrFld(mPROJEKT_LQaw.PQq7) & gAZ & ", " &
                    "" & gAZ & StrFld(mPROJEKT_LQaw.PQq8) & gAZ & ")"

        cmd = New OleDb.OleDbCommand(SQLstring, gCnn)

        If Not OleCommand(cmd, "PROJEKT_LQaw") Then
            Insert_PROJEKT_LQaw = False
            Exit Function
        End If

        Insert_PROJEKT_LQaw = True
        Exit Function

L0:
        ' DupKeyError inspects the error text, so a duplicate project number gets its own message
        ' instead of the raw error.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", MsgBoxStyle.Critical, "Fehler in Insert PROJEKT_LQaw")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Fehler in Insert PROJEKT_LQaw")
        End If
        Insert_PROJEKT_LQaw = False

    End Function

    Public Function Read_PROJEKT_LQaw(nPQprojektnr As Long) As PROJEKT_LQaw
        Dim cmd As OleDb.OleDbCommand
        Dim rdr As OleDb.OleDbDataReader
        Dim SQLstring As String
        Dim L1 As New PROJEKT_LQaw

        On Error GoTo L0

        ' If several rows share a project number, only the first row the reader returns is used.
        SQLstring = "SELECT * FROM PROJEKT_LQaw WHERE PQprojektnr = " & nPQprojektnr

        cmd = New OleDb.OleDbCommand(SQLstring, gCnn)

        rdr = cmd.ExecuteReader()

        ' The Boolean from Read is ignored. HasRows decides instead, and it is False for an empty
        ' result, which sends the method to the Nothing branch.
        rdr.Read()
        If rdr.HasRows Then
            L1.PQprojektnr = CheckDBNull(rdr.Item("PQprojektnr"), enumObjectType.StrucTypeLong)
            L1.PQq1 = CheckDBNull(rdr.Item("PQq1"), enumObjectType.StrucTypeDecimal)
            L1.PQq2 = CheckDBNull(rdr.Item("PQq2"), enumObjectType.StrucTypeDecimal)
            L1.PQq3 = CheckDBNull(rdr.Item("PQq3"), enumObjectType.StrucTypeDecimal)
            L1.PQq4 = CheckDBNull(rdr.Item("PQq4"), enumObjectType.StrucTypeDecimal)
            L1.PQq5 = CheckDBNull(rdr.Item("PQq5"), enumObjectType.StrucTypeDecimal)
            L1.PQq6 = CheckDBNull(rdr.Item("PQq6"), enumObjectType.StrucTypeDecimal)
            L1.PQq7 = CheckDBNull(rdr.Item("PQq7"), enumObjectType.StrucTypeDecimal)
            L1.PQq8 = CheckDBNull(rdr.Item("PQq8"), enumObjectType.StrucTypeDecimal)
        Else
            ' Callers must check for Nothing, because an unknown project number produces this
            ' result, not an empty record.
            L1 = Nothing
        End If
        rdr.Close()
        Read_PROJEKT_LQaw = L1

        Exit Function


L0:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_PROJEKT_LQ")
        Read_PROJEKT_LQaw = Nothing

    End Function

    ''' <summary>
    ''' All properties are plain stores with no checks. Any Long, including 0, is accepted, though 0
    ''' changes what Delete_PROJEKT_LQaw removes.
    ''' </summary>
    Public Property PQprojektnr() As Long
        Get
            PQprojektnr = mPQprojektnr
        End Get
        Set(ByVal Value As Long)
            mPQprojektnr = Value
        End Set
    End Property


    Public Property PQq1() As Decimal
        Get
            PQq1 = mPQq1
        End Get
        Set(ByVal Value As Decimal)
            mPQq1 = Value
        End Set
    End Property

    Public Property PQq2() As Decimal
        Get
            PQq2 = mPQq2
        End Get
        Set(ByVal Value As Decimal)
            mPQq2 = Value
        End Set
    End Property

    Public Property PQq3() As Decimal
        Get
            PQq3 = mPQq3
        End Get
        Set(ByVal Value As Decimal)
            mPQq3 = Value
        End Set
    End Property

    Public Property PQq4() As Decimal
        Get
            PQq4 = mPQq4
        End Get
        Set(ByVal Value As Decimal)
            mPQq4 = Value
        End Set
    End Property

    Public Property PQq5() As Decimal
        Get
            PQq5 = mPQq5
        End Get
        Set(ByVal Value As Decimal)
            mPQq5 = Value
        End Set
    End Property
    Public Property PQq6() As Decimal
        Get
            PQq6 = mPQq6
        End Get
        Set(ByVal Value As Decimal)
            mPQq6 = Value
        End Set
    End Property
    Public Property PQq7() As Decimal
        Get
            PQq7 = mPQq7
        End Get
        Set(ByVal Value As Decimal)
            mPQq7 = Value
        End Set
    End Property
    ''' <summary>
    ''' PQq8 is the last of the eight value slots, matching the eight q-columns written by Insert
    ''' and Update and read by Read.
    ''' </summary>
    Public Property PQq8() As Decimal
        Get
            PQq8 = mPQq8
        End Get
        Set(ByVal Value As Decimal)
            mPQq8 = Value
        End Set
    End Property
End Class
