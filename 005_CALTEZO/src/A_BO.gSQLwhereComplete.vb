' Restricts SQL WHERE text to the projects the current Windows user is assigned to, and counts
' licensed user names across two company databases. gSQLwhereComplete returns the caller's text
' unchanged for user names starting with "*", or unless project security is above "0" and
' USRbersystem is not "2". BauartHackTest queries through the shared connection gCnn.
Imports System.Windows.Forms.ListViewItem
Imports s2industries.ZUGFeRD
Imports GCON.A_GLO
Imports GCON.mTAPI
Imports VB = Microsoft.VisualBasic
Imports System.Text.Encoding
Imports System.Data.Common
Partial Public Class A_BO

    Public Shared Function gSQLwhereComplete(ByVal nFeld As String, ByVal nSQL As String) As String

        Dim tErgebnis As String
        Dim tErgebnisEnd As String

        If GCON.syKonstanten.gWinUser.StartsWith("*") Then
            Return nSQL
        Else
            If GCON.syKonstanten.gProjektSicherheit > "0" And CALTEZO.A_BO.gUSR.USRbersystem <> "2" Then
                ' Überprüfen ob problem
                If VB.Trim(nSQL).StartsWith("WHERE") = True Then
                    nSQL = VB.Trim(nSQL)
                    If nSQL.IndexOf("ORDER BY") > 0 Then
                        ' Drops the leading "WHERE " (six characters) and splits off the sort
                        ' clause, e.g. "WHERE a=1 ORDER BY b" gives "a=1 " and "ORDER BY b".
                        tErgebnis = nSQL.Substring(6, nSQL.IndexOf("ORDER BY") - 6)
                        tErgebnisEnd = nSQL.Substring(nSQL.IndexOf("ORDER BY"))
                    Else
                        tErgebnis = nSQL.Substring(6)
                    End If
                    ' Parentheses keep an OR in the caller's condition from bypassing the project
                    ' filter; quotes in the user name are doubled.
                    Return "WHERE " & nFeld & " = ANY(SELECT PJUprojektnr FROM PROJEKT_USR " & _
                                         "where PJUbenutzer = '" & GCON.syKonstanten.gWinUser.Replace("'", "''") & "') AND (" & tErgebnis & ") " & tErgebnisEnd
                Else
                    ' Text not starting with WHERE is discarded and the global gSQLwhere is
                    ' appended instead.
                    Return "WHERE " & nFeld & " = ANY(SELECT PJUprojektnr FROM PROJEKT_USR " & _
                                 "where PJUbenutzer = '" & GCON.syKonstanten.gWinUser.Replace("'", "''") & "') " & GCON.syKonstanten.gSQLwhere

                End If

            Else
                Return nSQL
            End If

        End If

    End Function

    Public Shared Function BauartHackTest(ByVal lFIRMA As CALTEZO.FIRMAListe) As Long
        Dim tCMD As OleDb.OleDbCommand
        Dim tRD As OleDb.OleDbDataReader
        Dim tZ As Long

        Dim tSQL As String
        BauartHackTest = 0

        ' Pairs the current database with the other company's: company 2's when the current one is
        ' 1, otherwise company 1's.
        If GCON.syKonstanten.gFirma = 1 Then
            tSQL = "(SELECT USRbenutzer from BENUTZER where USRlickey <> '') UNION (SELECT USRbenutzer from " & lFIRMA.Get_FIRMA(2).FIRdir_db & ".dbo.BENUTZER WHERE USRlickey <> '')"
        Else
            tSQL = "(SELECT USRbenutzer from BENUTZER where USRlickey <> '') UNION (SELECT USRbenutzer from " & lFIRMA.Get_FIRMA(1).FIRdir_db & ".dbo.BENUTZER WHERE USRlickey <> '')"
        End If

        tCMD = New OleDb.OleDbCommand(tSQL, GCON.syKonstanten.gCnn)
        tRD = tCMD.ExecuteReader
        If tRD.HasRows Then
            While tRD.Read
                ' UNION removes duplicate names, so a user with a key in both databases counts
                ' once; no rows gives 0.
                BauartHackTest += 1
            End While
        End If
        tRD.Close()

    End Function


End Class
