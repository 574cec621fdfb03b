' Part of the System.Data.OleDb stand-in: rewrites the SQL Server / Access SQL the code writes into PostgreSQL's
' dialect, and defines the SQL Server functions the code calls.
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Friend Module SqlDialekt

        ''' <summary>
        ''' SQL Server's functions, defined in each database when the stand-in first opens it, and = / &lt;&gt; between a
        ''' text column and a number, which SQL Server compares after turning the text into a number.
        ''' </summary>
        Friend Const Funktionen As String =
            "CREATE OR REPLACE FUNCTION getdate() RETURNS timestamp LANGUAGE sql AS 'SELECT localtimestamp(3)';" &
            "CREATE OR REPLACE FUNCTION year(timestamp) RETURNS int LANGUAGE sql IMMUTABLE AS 'SELECT extract(year FROM $1)::int';" &
            "CREATE OR REPLACE FUNCTION text_gleich_zahl(text, bigint) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1::numeric = $2';" &
            "CREATE OR REPLACE FUNCTION text_ungleich_zahl(text, bigint) RETURNS boolean LANGUAGE sql IMMUTABLE AS 'SELECT $1::numeric <> $2';" &
            "DO $$ BEGIN CREATE OPERATOR = (LEFTARG = text, RIGHTARG = bigint, FUNCTION = text_gleich_zahl);" &
            "CREATE OPERATOR <> (LEFTARG = text, RIGHTARG = bigint, FUNCTION = text_ungleich_zahl); EXCEPTION WHEN duplicate_function THEN NULL; END $$;"

        Private ReadOnly mZeit As New Regex("^\d{1,2}:\d{2}(:\d{2})?( ?[AP]M)?$", RegexOptions.IgnoreCase)
        Private ReadOnly mAccessDatum As New Regex("\G#(\d{1,2})/(\d{1,2})/(\d{4})( [\d:]+)?#")
        Private Const O As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

        ''' <summary>A time alone is how VB writes an empty Date; SQL Server reads it as that time on 1900-01-01.</summary>
        Function Datumstext(ByVal nText As String) As String
            Return If(mZeit.IsMatch(nText), "1900-01-01 " & nText, nText)
        End Function

        ''' <summary>
        ''' Rewrites one statement. Literals are set aside first ("..." becomes '...'), so that the later steps see only
        ''' names, keywords and parentheses. nFremd receives the other databases named as db.dbo.table.
        ''' </summary>
        Function Umschreiben(ByVal nSQL As String, ByVal nDatenbank As String, ByVal nFremd As List(Of String)) As String
            Dim lLiterale As New List(Of String)
            Dim s As New StringBuilder()
            Dim lNr As Integer = 0
            Dim i As Integer = 0
            While i < nSQL.Length
                Dim c As Char = nSQL(i)
                If c = """"c OrElse c = "'"c Then
                    Dim t As New StringBuilder()
                    Dim j As Integer = i + 1
                    While j < nSQL.Length
                        If nSQL(j) = c Then
                            If j + 1 < nSQL.Length AndAlso nSQL(j + 1) = c Then j += 1 Else Exit While
                        End If
                        t.Append(nSQL(j))
                        j += 1
                    End While
                    Dim lText = Datumstext(t.ToString())
                    s.Append(ChrW(1) & lLiterale.Count & ChrW(1))
                    lLiterale.Add("'" & lText.Replace("'", "''") & "'")
                    i = j + 1
                ElseIf c = "["c AndAlso nSQL.IndexOf("]"c, i) > i Then
                    Dim j = nSQL.IndexOf("]"c, i)
                    s.Append("""" & nSQL.Substring(i + 1, j - i - 1).ToLowerInvariant() & """")
                    i = j + 1
                ElseIf c = "?"c Then
                    lNr += 1
                    s.Append("@p" & lNr)
                    i += 1
                ElseIf c = "#"c AndAlso mAccessDatum.IsMatch(nSQL, i) Then
                    Dim m = mAccessDatum.Match(nSQL, i)
                    s.Append(ChrW(1) & lLiterale.Count & ChrW(1))
                    lLiterale.Add(String.Format("'{0}-{1}-{2}{3}'", m.Groups(3).Value, m.Groups(1).Value, m.Groups(2).Value, m.Groups(4).Value))
                    i += m.Length
                Else
                    s.Append(c)
                    i += 1
                End If
            End While

            ' SQL Server reads "12and" as 12 followed by AND; PostgreSQL 15 rejects it.
            Dim q As String = Regex.Replace(s.ToString(), "(?<![\w@.])(\d+(?:\.\d+)?)(?=[A-Za-z_])(?![eE][+-]?\d)", "$1 ")
            q = Regex.Replace(q, "\bSET\s+(ANSI_NULLS|QUOTED_IDENTIFIER)\s+(ON|OFF)\s*;?", "", O).Trim().TrimEnd(";"c).Trim()
            Dim lSperren = Regex.IsMatch(q, "\bWITH\s*\(\s*UPDLOCK\s*\)", O)
            q = Regex.Replace(q, "\s*\bWITH\s*\(\s*UPDLOCK\s*\)", "", O)
            q = Regex.Replace(q, "\bCHAR\s*\(", "chr(", O)
            q = Regex.Replace(q, "\bLIKE\b", "ILIKE", O) ' SQL Server's collation compares without case
            q = Aufrufe(q, "DATEADD", Function(a) String.Format("({2} + ({1}) * interval '1 {0}')", a(0), a(1), a(2)))
            q = Aufrufe(q, "DATEPART", Function(a) String.Format("extract({0} FROM {1})::int", a(0), a(1)))
            q = Aufrufe(q, "CONVERT", Function(a) String.Format("CAST({1} AS {0})", a(0), a(1)))
            q = Stuff(q)
            q = Oben(q)
            q = Verbund(q)
            If lSperren Then q &= " FOR UPDATE"
            q = Regex.Replace(q, "\b(\w+)\.dbo\.", Function(m)
                                                       Dim lDb = m.Groups(1).Value.ToLowerInvariant()
                                                       If lDb = nDatenbank Then Return ""
                                                       If Not nFremd.Contains(lDb) Then nFremd.Add(lDb)
                                                       Return """" & lDb & """."
                                                   End Function, O)
            Return Regex.Replace(q, ChrW(1) & "(\d+)" & ChrW(1), Function(m) lLiterale(CInt(m.Groups(1).Value)))
        End Function

        ''' <summary>Index of the parenthesis that closes the one before nAb (or the end of the text).</summary>
        Private Function Ende(ByVal q As String, ByVal nAb As Integer) As Integer
            Dim lTiefe As Integer = 0
            For i As Integer = nAb To q.Length - 1
                If q(i) = "("c Then lTiefe += 1
                If q(i) = ")"c Then
                    If lTiefe = 0 Then Return i
                    lTiefe -= 1
                End If
            Next
            Return q.Length
        End Function

        ''' <summary>The arguments of a call whose "(" is at nAuf, split at their own commas.</summary>
        Private Function Argumente(ByVal q As String, ByVal nAuf As Integer) As List(Of String)
            Dim lListe As New List(Of String)
            Dim lStart = nAuf + 1
            Dim lZu = Ende(q, lStart)
            Dim i = lStart
            While i < lZu
                If q(i) = "("c Then
                    i = Ende(q, i + 1)
                ElseIf q(i) = ","c Then
                    lListe.Add(q.Substring(lStart, i - lStart).Trim())
                    lStart = i + 1
                End If
                i += 1
            End While
            lListe.Add(q.Substring(lStart, lZu - lStart).Trim())
            Return lListe
        End Function

        ''' <summary>Replaces each call of the function nName by what nNeu makes of its arguments.</summary>
        Private Function Aufrufe(ByVal q As String, ByVal nName As String, ByVal nNeu As Func(Of List(Of String), String)) As String
            Dim m = Regex.Match(q, "\b" & nName & "\s*\(", O)
            While m.Success
                Dim lAuf = m.Index + m.Length - 1
                Dim lArgumente = Argumente(q, lAuf)
                Dim lNeu = nNeu(lArgumente)
                q = q.Substring(0, m.Index) & lNeu & q.Substring(Ende(q, lAuf + 1) + 1)
                m = Regex.Match(q, "\b" & nName & "\s*\(", O)
            End While
            Return q
        End Function

        ''' <summary>SELECT TOP n ... becomes SELECT ... LIMIT n at the end of the same (sub)select.</summary>
        Private Function Oben(ByVal q As String) As String
            Dim m = Regex.Match(q, "\bSELECT\s+(DISTINCT\s+)?TOP\s+(\d+)\s+", O)
            While m.Success
                Dim lRest = m.Index + m.Length
                Dim lEnde = Ende(q, lRest)
                q = q.Substring(0, m.Index) & "SELECT " & m.Groups(1).Value & q.Substring(lRest, lEnde - lRest).TrimEnd() &
                    " LIMIT " & m.Groups(2).Value & q.Substring(lEnde)
                m = Regex.Match(q, "\bSELECT\s+(DISTINCT\s+)?TOP\s+(\d+)\s+", O)
            End While
            Return q
        End Function

        ''' <summary>
        ''' STUFF((SELECT sep + x [AS [text()]] FROM ... [ORDER BY o] FOR XML PATH('')[, TYPE).value(...)], 1, n, '')
        ''' becomes (SELECT string_agg(x, sep [ORDER BY o]) FROM ...).
        ''' </summary>
        Private Function Stuff(ByVal q As String) As String
            Return Aufrufe(q, "STUFF", Function(a)
                                           Dim m = Regex.Match(a(0), "^\(\s*SELECT\s+(.+?)\s*\+\s*(.+?)(\s+AS\s+""text\(\)"")?\s+(FROM\s.*?)" &
                                               "(\s+ORDER\s+BY\s+(.*?))?\s+FOR\s+XML\s+PATH\s*\(.*?\)(\s*,\s*TYPE)?\s*\)(\s*\.\s*value\s*\(.*\))?$", O)
                                           If Not m.Success Then Return "overlay(" & a(0) & " placing " & a(3) & " from " & a(1) & " for " & a(2) & ")"
                                           Return String.Format("(SELECT string_agg(({1})::text, {0}{2}) {3})", m.Groups(1).Value, m.Groups(2).Value,
                                               If(m.Groups(6).Success, " ORDER BY " & m.Groups(6).Value, ""), m.Groups(4).Value)
                                       End Function)
        End Function

        ''' <summary>T-SQL UPDATE/DELETE of a table that is joined in a FROM clause.</summary>
        Private Function Verbund(ByVal q As String) As String
            Dim m = Regex.Match(q, "^\s*UPDATE\s+(\w+)\s+SET\s", O)
            Dim lFrom = If(m.Success, Oberste(q, "FROM", m.Index + m.Length), -1)
            If lFrom > 0 Then
                Return q.Substring(0, lFrom) & "WHERE ctid IN (SELECT " & m.Groups(1).Value & ".ctid " & q.Substring(lFrom) & ")"
            End If
            m = Regex.Match(q, "^\s*DELETE\s+(?!FROM\b)(\w+)\s+(FROM\s.*)$", O)
            If m.Success Then Return "DELETE FROM " & m.Groups(1).Value & " WHERE ctid IN (SELECT " & m.Groups(1).Value & ".ctid " & m.Groups(2).Value & ")"
            Return q
        End Function

        ''' <summary>Where the keyword first stands outside all parentheses after nAb, or -1.</summary>
        Private Function Oberste(ByVal q As String, ByVal nWort As String, ByVal nAb As Integer) As Integer
            For Each m As Match In Regex.Matches(q, "\b" & nWort & "\b", O)
                Dim lVor = q.Substring(nAb, Math.Max(0, m.Index - nAb))
                If m.Index >= nAb AndAlso lVor.Count(Function(c) c = "("c) = lVor.Count(Function(c) c = ")"c) Then Return m.Index
            Next
            Return -1
        End Function

    End Module

End Namespace
