Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.xml
Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON

''' <summary>
''' Holds WWW_ANHANG rows, each joined with its SYSTORE record, in memory so callers can read them
''' by position, rotate the first three and get the count.
''' </summary>
Public Class WWW_ANHANGListe
    ''' <summary>
    ''' Keys are the zero-based Long row positions given during loading, so the SortedList keeps
    ''' rows in the order the query returned them.
    ''' </summary>
    Private lstWWW_ANHANG As New SortedList

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Both arguments are pasted verbatim into the SQL text: gSQLlimit goes between SELECT and *,
    ''' and gSQLwhere goes after the join. For example, "TOP 5" and "WHERE WAprojektnr = 7" give
    ''' SELECT TOP 5 * FROM (...) WHERE WAprojektnr = 7.
    ''' </summary>
    Public Sub Load_WWW_ANHANG_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)

        Dim myWWW_ANHANG As CALTEZO.WWW_ANHANG
        ' Clearing first means each call replaces the previous contents rather than appending to
        ' them.
        lstWWW_ANHANG.Clear()
        Dim WWW_ANHANGDR As OleDbDataReader = Nothing
        Try
            Dim gSQL As String
            gSQL = "SELECT " + gSQLlimit + " * FROM (WWW_ANHANG INNER JOIN SYSTORE ON WWW_ANHANG.WAstoreid = SYSTORE.STstoreid) " + gSQLwhere
            ' Runs on the shared connection gCnn, which must already be open or ExecuteReader
            ' throws.
            Dim WWW_ANHANGCommand As New OleDbCommand(gSQL, gCnn)
            WWW_ANHANGDR = WWW_ANHANGCommand.ExecuteReader
            ' myCount starts at 0 by default, so the first row gets key 0.
            Dim myCount As Long
            Do While WWW_ANHANGDR.Read()
                myWWW_ANHANG = New CALTEZO.WWW_ANHANG
                myWWW_ANHANG.WAprojektnr = syFunktionen.CheckDBNull(WWW_ANHANGDR("WAprojektnr"), enumObjectType.LngType)
                myWWW_ANHANG.WAeinheitennr = syFunktionen.CheckDBNull(WWW_ANHANGDR("WAeinheitennr"), enumObjectType.StrType)
                myWWW_ANHANG.WAstoreid = syFunktionen.CheckDBNull(WWW_ANHANGDR("WAstoreid"), enumObjectType.LngType)
                myWWW_ANHANG.WAhomepage = syFunktionen.CheckDBNull(WWW_ANHANGDR("WAhomepage"), enumObjectType.StrType)
                myWWW_ANHANG.WAbereich = syFunktionen.CheckDBNull(WWW_ANHANGDR("WAbereich"), enumObjectType.StrType)
                myWWW_ANHANG.WAtext = syFunktionen.CheckDBNull(WWW_ANHANGDR("WAtext"), enumObjectType.StrType)
                myWWW_ANHANG.WAsort = syFunktionen.CheckDBNull(WWW_ANHANGDR("WAsort"), enumObjectType.LngType)

                ' The underscore fields come from the SYSTORE side of the join, matched on
                ' WAstoreid = STstoreid.
                myWWW_ANHANG._STtitel = syFunktionen.CheckDBNull(WWW_ANHANGDR("STtitel"), enumObjectType.StrType)
                myWWW_ANHANG._STflrid = syFunktionen.CheckDBNull(WWW_ANHANGDR("STflrid"), enumObjectType.LngType)
                myWWW_ANHANG._STdescription = syFunktionen.CheckDBNull(WWW_ANHANGDR("STdescription"), enumObjectType.StrType)
                myWWW_ANHANG._STdatum = syFunktionen.CheckDBNull(WWW_ANHANGDR("STdatum"), enumObjectType.DatType)
                myWWW_ANHANG._STfileorig = syFunktionen.CheckDBNull(WWW_ANHANGDR("STfileorig"), enumObjectType.StrType)
                myWWW_ANHANG._STfilename = syFunktionen.CheckDBNull(WWW_ANHANGDR("STfilename"), enumObjectType.StrType)
                myWWW_ANHANG._STfilesize = syFunktionen.CheckDBNull(WWW_ANHANGDR("STfilesize"), enumObjectType.LngType)
                myWWW_ANHANG._STfiletype = syFunktionen.CheckDBNull(WWW_ANHANGDR("STfiletype"), enumObjectType.StrType)
                myWWW_ANHANG._SThash = syFunktionen.CheckDBNull(WWW_ANHANGDR("SThash"), enumObjectType.StrType)
                myWWW_ANHANG._STrevision = syFunktionen.CheckDBNull(WWW_ANHANGDR("STrevision"), enumObjectType.LngType)
                myWWW_ANHANG._STcheckout = syFunktionen.CheckDBNull(WWW_ANHANGDR("STcheckout"), enumObjectType.BoolType)
                myWWW_ANHANG._STstoremode = syFunktionen.CheckDBNull(WWW_ANHANGDR("STstoremode"), enumObjectType.StrType)
                myWWW_ANHANG._STklasse = syFunktionen.CheckDBNull(WWW_ANHANGDR("STklasse"), enumObjectType.StrType)
                myWWW_ANHANG._STinaktiv = syFunktionen.CheckDBNull(WWW_ANHANGDR("STinaktiv"), enumObjectType.BoolType)
                myWWW_ANHANG._STweb = syFunktionen.CheckDBNull(WWW_ANHANGDR("STweb"), enumObjectType.BoolType)
                myWWW_ANHANG._STcloud = syFunktionen.CheckDBNull(WWW_ANHANGDR("STcloud"), enumObjectType.BoolType)
                myWWW_ANHANG._STfreidat = syFunktionen.CheckDBNull(WWW_ANHANGDR("STfreidat"), enumObjectType.DatType)
                myWWW_ANHANG._STfreiusr = syFunktionen.CheckDBNull(WWW_ANHANGDR("STfreiusr"), enumObjectType.StrType)


                ' Using the running counter as key keeps keys unique and contiguous, which is what
                ' Shift_Bilder's fixed positions 0, 1 and 2 depend on.
                lstWWW_ANHANG.Add(myCount, myWWW_ANHANG)
                myCount = myCount + 1
            Loop
            WWW_ANHANGDR.Close()

        Catch ex As Exception
            ' On failure the reader is closed and the error shown, and the list keeps whatever
            ' rows were added before the exception.
            If WWW_ANHANGDR IsNot Nothing AndAlso Not WWW_ANHANGDR.IsClosed Then WWW_ANHANGDR.Close()
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Load_WWW_ANHANG")
        End Try
    End Sub

    ''' <summary>
    ''' Rotates only the first three entries left by Shiftcount - 1 steps, and only if each of them
    ''' has an empty WAeinheitennr and WAbereich "B"; every other entry stays where it is.
    ''' </summary>
    Public Sub Shift_Bilder(ByVal Shiftcount As Long)


        Dim Pos1 As Long = 0
        Dim Pos2 As Long = 1
        Dim Pos3 As Long = 2
        Dim myBild As CALTEZO.WWW_ANHANG

        ' Returning here also protects the key lookups below, which need keys 0, 1 and 2 to exist.
        If lstWWW_ANHANG.Count < 3 Then
            Exit Sub
        End If

        If lstWWW_ANHANG.Item(Pos1).WAeinheitennr = "" _
        And lstWWW_ANHANG.Item(Pos1).WAbereich = "B" _
        And lstWWW_ANHANG.Item(Pos2).WAeinheitennr = "" _
        And lstWWW_ANHANG.Item(Pos2).WAbereich = "B" _
        And lstWWW_ANHANG.Item(Pos3).WAeinheitennr = "" _
        And lstWWW_ANHANG.Item(Pos3).WAbereich = "B" Then
            'OK
        Else
            Exit Sub
        End If

        Dim i As Long

        ' Each pass moves entry 1 to 0, entry 2 to 1 and the old entry 0 to 2. With A,B,C and
        ' Shiftcount 3 there are two passes, giving B,C,A and then C,A,B. A Shiftcount of 1 or
        ' less runs no pass.
        For i = 1 To Shiftcount - 1
            myBild = lstWWW_ANHANG.Item(Pos1)
            lstWWW_ANHANG.Item(Pos1) = lstWWW_ANHANG.Item(Pos2)
            lstWWW_ANHANG.Item(Pos2) = lstWWW_ANHANG.Item(Pos3)
            lstWWW_ANHANG.Item(Pos3) = myBild
        Next


    End Sub

    ''' <summary>
    ''' The argument is used as a list key, so it selects the row at that zero-based load position.
    ''' </summary>
    Public Function Get_WWW_ANHANG(ByVal mWAprojektnr As Long) As CALTEZO.WWW_ANHANG
        Try
            ' A key that is not in the SortedList yields Nothing, and any exception thrown by the
            ' lookup also ends in Nothing.
            Get_WWW_ANHANG = lstWWW_ANHANG.Item(mWAprojektnr)
        Catch
            Get_WWW_ANHANG = Nothing
        End Try
    End Function

    Public Property Count_WWW_ANHANG() As Long

        Get
            ' This is the number of rows from the last load.
            Return lstWWW_ANHANG.Count
        End Get

        Set(ByVal value As Long)

        End Set

    End Property

End Class
