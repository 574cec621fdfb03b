' Reads rows of the BENUTZER table over the shared connection gCnn into an in-memory SortedList
' and hands them out by their position in the read order. Load_BENUTZER_Liste must run before
' Get_BENUTZER or Count_BENUTZER return anything, and each load replaces the earlier contents.
' Many columns are read inside their own Try blocks with a fixed fallback, so a table where
' reading such a column throws, for example because it does not exist, still loads. Any other
' failure while querying or reading shows a message box and keeps the rows added up to that point.
Imports GCON

Public Class BENUTZERListe
    ''' <summary>
    ''' Keyed by a Long row counter starting at 1 for the first row read, with BENUTZER objects as
    ''' values; the SortedList keeps them in key order, which is the read order.
    ''' </summary>
    Private lstBENUTZER As SortedList
    Public Sub New()
        lstBENUTZER = New SortedList()
    End Sub
    ''' <summary>
    ''' gSQLlimit is placed between SELECT and *, and gSQLwhere is appended after the table name,
    ''' both verbatim. For example, "TOP 5" and "WHERE USRinaktiv = 0" give "SELECT TOP 5 * FROM
    ''' BENUTZER WHERE USRinaktiv = 0". Two empty strings select every row.
    ''' </summary>
    Public Sub Load_BENUTZER_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        ' Cleared first so a reload, or a load that fails part way, never mixes in rows from a
        ' previous call.
        lstBENUTZER.Clear()

        Dim BENUTZER As BENUTZER
        Dim OleDbCommand As OleDb.OleDbCommand
        Dim OleDbDataReader As OleDb.OleDbDataReader = Nothing
        ' Starts at 0 and is incremented before each Add, so keys run 1, 2, 3 and so on, and they
        ' restart at 1 on every load.
        Dim nZeile As Long
        Try
            Dim gSQL As String
            gSQL = "SELECT " & gSQLlimit & " * FROM BENUTZER " & gSQLwhere
            OleDbCommand = New OleDb.OleDbCommand(gSQL, gCnn)
            OleDbDataReader = OleDbCommand.ExecuteReader()
            Do While OleDbDataReader.Read()
                nZeile += 1
                BENUTZER = New BENUTZER()
                ' Columns read without their own Try are required. If one of them throws, control
                ' jumps to the outer Catch, the loop stops, and the current row is not added.
                BENUTZER.USRbenutzer = CheckDBNull(OleDbDataReader("USRbenutzer"), enumObjectType.StrType)
                BENUTZER.USRname = CheckDBNull(OleDbDataReader("USRname"), enumObjectType.StrType)
                BENUTZER.USRpassword = CheckDBNull(OleDbDataReader("USRpassword"), enumObjectType.StrType)
                BENUTZER.USRbersystem = CheckDBNull(OleDbDataReader("USRbersystem"), enumObjectType.StrType)
                BENUTZER.USRberbenutzer = CheckDBNull(OleDbDataReader("USRberbenutzer"), enumObjectType.StrType)
                BENUTZER.USRberbasis = CheckDBNull(OleDbDataReader("USRberbasis"), enumObjectType.StrType)
                BENUTZER.USRberadresse = CheckDBNull(OleDbDataReader("USRberadresse"), enumObjectType.StrType)
                BENUTZER.USRbercrm = CheckDBNull(OleDbDataReader("USRbercrm"), enumObjectType.StrType)
                BENUTZER.USRberkvertrag = CheckDBNull(OleDbDataReader("USRberkvertrag"), enumObjectType.StrType)
                BENUTZER.USRberar = CheckDBNull(OleDbDataReader("USRberar"), enumObjectType.StrType)
                BENUTZER.USRberprojekt = CheckDBNull(OleDbDataReader("USRberprojekt"), enumObjectType.StrType)
                BENUTZER.USRberwvertrag = CheckDBNull(OleDbDataReader("USRberwvertrag"), enumObjectType.StrType)
                BENUTZER.USRberer = CheckDBNull(OleDbDataReader("USRberer"), enumObjectType.StrType)
                BENUTZER.USRbermaengel = CheckDBNull(OleDbDataReader("USRbermaengel"), enumObjectType.StrType)
                ' The optional permission columns from here on fall back to "0" when reading them
                ' throws.
                Try
                    BENUTZER.USRbermietverwaltung = CheckDBNull(OleDbDataReader("USRbermietverwaltung"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRbermietverwaltung = "0"
                End Try
                Try
                    BENUTZER.USRberelba = CheckDBNull(OleDbDataReader("USRberelba"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRberelba = "0"
                End Try
                Try
                    BENUTZER.USRberERctl = CheckDBNull(OleDbDataReader("USRberERctl"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRberERctl = "0"
                End Try
                Try
                    BENUTZER.USRberERfrei = CheckDBNull(OleDbDataReader("USRberERfrei"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRberERfrei = "0"
                End Try
                Try
                    BENUTZER.USRbersperreVK = CheckDBNull(OleDbDataReader("USRbersperreVK"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRbersperreVK = "0"
                End Try
                Try
                    BENUTZER.USRbersperrePR = CheckDBNull(OleDbDataReader("USRbersperrePR"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRbersperrePR = "0"
                End Try
                Try
                    BENUTZER.USRberdb1 = CheckDBNull(OleDbDataReader("USRberdb1"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRberdb1 = "0"
                End Try
                Try
                    BENUTZER.USRberreport = CheckDBNull(OleDbDataReader("USRberreport"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRberreport = "0"
                End Try
                Try
                    BENUTZER.USRbererbuch = CheckDBNull(OleDbDataReader("USRbererbuch"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRbererbuch = "0"
                End Try
                Try
                    BENUTZER.USRberportal = CheckDBNull(OleDbDataReader("USRberportal"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRberportal = "0"
                End Try
                ' USRwvoutlook and USRinaktiv are converted with IntType, and USRprojektnr with
                ' LngType. The other columns use StrType, and the audit dates use DteType.
                BENUTZER.USRwvoutlook = CheckDBNull(OleDbDataReader("USRwvoutlook"), enumObjectType.IntType)
                BENUTZER.USRchdr1 = CheckDBNull(OleDbDataReader("USRchdr1"), enumObjectType.StrType)
                BENUTZER.USRchdr2 = CheckDBNull(OleDbDataReader("USRchdr2"), enumObjectType.StrType)
                BENUTZER.USRcgridh1 = CheckDBNull(OleDbDataReader("USRcgridh1"), enumObjectType.StrType)
                BENUTZER.USRcgridh2 = CheckDBNull(OleDbDataReader("USRcgridh2"), enumObjectType.StrType)
                BENUTZER.USRcgridr = CheckDBNull(OleDbDataReader("USRcgridr"), enumObjectType.StrType)
                BENUTZER.USRcbot1 = CheckDBNull(OleDbDataReader("USRcbot1"), enumObjectType.StrType)
                BENUTZER.USRcbot2 = CheckDBNull(OleDbDataReader("USRcbot2"), enumObjectType.StrType)
                BENUTZER.USRctab1 = CheckDBNull(OleDbDataReader("USRctab1"), enumObjectType.StrType)
                BENUTZER.USRctab2 = CheckDBNull(OleDbDataReader("USRctab2"), enumObjectType.StrType)
                BENUTZER.USRctaba1 = CheckDBNull(OleDbDataReader("USRctaba1"), enumObjectType.StrType)
                BENUTZER.USRctaba2 = CheckDBNull(OleDbDataReader("USRctaba2"), enumObjectType.StrType)
                BENUTZER.USRctabc1 = CheckDBNull(OleDbDataReader("USRctabc1"), enumObjectType.StrType)
                BENUTZER.USRctabc2 = CheckDBNull(OleDbDataReader("USRctabc2"), enumObjectType.StrType)
                BENUTZER.USRdrucker = CheckDBNull(OleDbDataReader("USRdrucker"), enumObjectType.StrType)
                BENUTZER.USRmailsig = CheckDBNull(OleDbDataReader("USRmailsig"), enumObjectType.StrType)
                BENUTZER.USRprojektnr = CheckDBNull(OleDbDataReader("USRprojektnr"), enumObjectType.LngType)
                BENUTZER.USRinfo = CheckDBNull(OleDbDataReader("USRinfo"), enumObjectType.StrType)
                BENUTZER.USRcontactFolder = CheckDBNull(OleDbDataReader("USRcontactFolder"), enumObjectType.StrType)
                ' USRcontactSelect falls back to an empty string instead of "0".
                Try
                    BENUTZER.USRcontactSelect = CheckDBNull(OleDbDataReader("USRcontactSelect"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRcontactSelect = ""
                End Try
                BENUTZER.USRlogindata = CheckDBNull(OleDbDataReader("USRlogindata"), enumObjectType.StrType)
                BENUTZER.USRinaktiv = CheckDBNull(OleDbDataReader("USRinaktiv"), enumObjectType.IntType)
                BENUTZER.USRreset = CheckDBNull(OleDbDataReader("USRreset"), enumObjectType.StrType)
                BENUTZER.USRlickey = CheckDBNull(OleDbDataReader("USRlickey"), enumObjectType.StrType)
                ' When USRlickey2 cannot be read, it is left at whatever value a new BENUTZER
                ' already holds. USRland below is handled the same way.
                Try
                    BENUTZER.USRlickey2 = CheckDBNull(OleDbDataReader("USRlickey2"), enumObjectType.StrType)
                Catch ex As Exception
                    'nix
                End Try
                BENUTZER.USRtapiline = CheckDBNull(OleDbDataReader("USRtapiline"), enumObjectType.StrType)
                BENUTZER.USRloek = CheckDBNull(OleDbDataReader("USRloek"), enumObjectType.StrType)
                Try
                    BENUTZER.USRland = CheckDBNull(OleDbDataReader("USRland"), enumObjectType.StrType)
                Catch ex As Exception
                    'nix 
                End Try
                ' The fallbacks below differ per column: "pdf" for USRpdf, "C" for USRwvctl, and
                ' "B" for USRmailsubject.
                Try
                    BENUTZER.USRpdf = CheckDBNull(OleDbDataReader("USRpdf"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRpdf = "pdf"
                End Try
                Try
                    BENUTZER.USRwvctl = CheckDBNull(OleDbDataReader("USRwvctl"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRwvctl = "C"
                End Try
                Try
                    BENUTZER.USRmailsubject = CheckDBNull(OleDbDataReader("USRmailsubject"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRmailsubject = "B"
                End Try
                Try
                    BENUTZER.USRkategorie = CheckDBNull(OleDbDataReader("USRkategorie"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRkategorie = "0"
                End Try
                ' USRdokklasse falls back to Nothing rather than a string.
                Try
                    BENUTZER.USRdokklasse = CheckDBNull(OleDbDataReader("USRdokklasse"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRdokklasse = Nothing
                End Try
                Try
                    BENUTZER.USRbereich = CheckDBNull(OleDbDataReader("USRbereich"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRbereich = "0"
                End Try
                Try
                    BENUTZER.USRbereichStd = CheckDBNull(OleDbDataReader("USRbereichStd"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRbereichStd = "0"
                End Try
                Try
                    BENUTZER.USRvertraulich = CheckDBNull(OleDbDataReader("USRvertraulich"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRvertraulich = "0"
                End Try
                ' USRvtlselect falls back to "N". USRunterschrift, USRemail and USRstyle after it
                ' fall back to an empty string.
                Try
                    BENUTZER.USRvtlselect = CheckDBNull(OleDbDataReader("USRvtlselect"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRvtlselect = "N"
                End Try
                Try
                    BENUTZER.USRunterschrift = CheckDBNull(OleDbDataReader("USRunterschrift"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRunterschrift = ""
                End Try

                Try
                    BENUTZER.USRemail = CheckDBNull(OleDbDataReader("USRemail"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRemail = ""
                End Try

                Try
                    BENUTZER.USRstyle = CheckDBNull(OleDbDataReader("USRstyle"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRstyle = ""
                End Try

                Try
                    BENUTZER.USRabteilung = CheckDBNull(OleDbDataReader("USRabteilung"), enumObjectType.StrType)
                Catch ex As Exception
                    BENUTZER.USRabteilung = "0"
                End Try

                ' USRlastlogin falls back to Nothing when the date column cannot be read.
                Try
                    BENUTZER.USRlastlogin = CheckDBNull(OleDbDataReader("USRlastlogin"), enumObjectType.DteType)
                Catch ex As Exception
                    BENUTZER.USRlastlogin = Nothing
                End Try

                ' The short code and the four creation and change audit columns are required
                ' again, so a failure here ends the load at this row.
                BENUTZER.USRkurzz = CheckDBNull(OleDbDataReader("USRkurzz"), enumObjectType.StrType)

                BENUTZER.USReruser = CheckDBNull(OleDbDataReader("USReruser"), enumObjectType.StrType)
                BENUTZER.USRerda = CheckDBNull(OleDbDataReader("USRerda"), enumObjectType.DteType)
                BENUTZER.USRaeuser = CheckDBNull(OleDbDataReader("USRaeuser"), enumObjectType.StrType)
                BENUTZER.USRaeda = CheckDBNull(OleDbDataReader("USRaeda"), enumObjectType.DteType)

                ' The key is always unique because nZeile grows by one per row, so Add cannot fail
                ' on a duplicate key.
                lstBENUTZER.Add(nZeile, BENUTZER)
            Loop
            ' Closed here on the normal path. The Finally block covers the case where an exception
            ' left the reader open.
            OleDbDataReader.Close()
        Catch ex As Exception
            ' The error is shown but not rethrown, so the caller returns normally. Count_BENUTZER
            ' then reports only the rows loaded before the failure.
            MsgBox(ex.ToString(), MsgBoxStyle.Critical, "Fehler in Load_BENUTZER")
        Finally
            ' The reader stays Nothing if ExecuteReader itself failed, so it is checked before
            ' IsClosed.
            If OleDbDataReader IsNot Nothing AndAlso Not OleDbDataReader.IsClosed Then
                OleDbDataReader.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Looks up by the row counter key, not by the USRbenutzer column value. After loading three
    ''' rows, Get_BENUTZER(2) returns the second row read, while Get_BENUTZER(0) or Get_BENUTZER(4)
    ''' returns Nothing. Any exception during the lookup also yields Nothing.
    ''' </summary>
    Public Function Get_BENUTZER(ByVal mUSRbenutzer As Long) As BENUTZER
        Try
            Return lstBENUTZER(mUSRbenutzer)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the number of rows held from the last load. The setter discards any assigned value.
    ''' </summary>
    Public Property Count_BENUTZER() As Long
        Get
            Return lstBENUTZER.Count
        End Get
        Set(ByVal value As Long)
        End Set
    End Property
End Class
