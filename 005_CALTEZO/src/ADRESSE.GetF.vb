Imports GCON.modAPI_Funktionen

Imports GCON.syFunktionen
Imports GCON.syKonstanten
Imports System.Data.OleDb
Imports System.Globalization.CultureInfo


Partial Public Class ADRESSE
    '###############################################################################################
    '##########                           ADRESSE (adressen)                              ###########
    '###############################################################################################


    Public Shared Function GetF_ADadnr(ByVal nADemail As String, ByVal nADxname As String) As Long
        '==============================================================================
        '
        ' Beschreibung: Liest die ADRESSen.ADadnr anhand der ADRESSen.ADemail (gleich in Outlook)
        '               nADxname (Mailname = ADzuname) oder über CI
        ' Parameter   : 
        ' Rückgabe    : Erstellt am: 04.03.2019
        '==============================================================================
        GetF_ADadnr = 0
        ' Single quotes are stripped from both inputs, and any error here is swallowed, so the
        ' lookups below still run with whatever values remain.
        Try
            '############################################
            '  ZurErsterRegel

            If Len(nADemail) > 0 Then nADemail = nADemail.Replace("'", "")
            If Len(nADxname) > 0 Then nADxname = nADxname.Replace("'", "")
        Catch ex As Exception
            '##############################################
        End Try

        Dim cmd As OleDbCommand = Nothing
        Try
            '############################################
            '  ZurErsterRegel

            Dim nADadnr As Long
            Dim strSql As String
            Dim reader As OleDbDataReader

            ' Searches run from most to least specific, and the first row found wins. With an
            ' email they try email plus a name pattern, then email alone, then the AD_CI contact
            ' table. With a name they try ADxname and then the two reused commands below. Without
            ' either input the function returns 0.
            If nADemail <> "" Then
                If nADxname <> "" Then
                    Dim firmaschrott As String
                    ' Names longer than 10 characters lose their last 5 characters before the
                    ' wildcard is added. For example, "Mustermann GmbH" (15 characters) becomes
                    ' "Mustermann%", while "Meier" becomes "Meier%". This keeps the LIKE pattern
                    ' from being too short and too broad.
                    If Len(nADxname) > 10 Then
                        firmaschrott = nADxname.Substring(0, Len(nADxname) - 5) & "%"
                    Else ' zu kurze syLIKE-Bedingungne vermeiden.
                        firmaschrott = nADxname.Substring(0, Len(nADxname)) & "%"
                    End If

                    ' The pattern is matched against ADsube, not ADxname. Rows whose ADloek is '*'
                    ' are excluded from every query in this function.
                    strSql = "Select ADadnr from ADRESSE WHERE ADemail = ? AND ADsube like ? AND ADloek<>'*'"
                    cmd = New OleDbCommand(strSql, GCON.syKonstanten.gCnn)
                    cmd.Parameters.AddWithValue("@ADemail", nADemail)
                    cmd.Parameters.AddWithValue("@ADsube", firmaschrott)
                    ' Only the first row is used. The reader is closed before returning so that
                    ' the shared connection gCnn has no open reader left for the next command.
                    reader = cmd.ExecuteReader
                    While reader.Read
                        nADadnr = GCON.syFunktionen.CheckDBNull(reader("ADadnr"), enumObjectType.CaltezoLongInteger)
                        reader.Close()
                        Return nADadnr
                    End While
                    reader.Close()
                End If

                ' 1. Versuch ZurErsterRegel
                strSql = "Select ADadnr from ADRESSE WHERE ADemail = ? AND ADloek<>'*'"
                ' This is a new command with a single email parameter. The AD_CI query below
                ' reuses it.
                cmd = New OleDbCommand(strSql, GCON.syKonstanten.gCnn)
                cmd.Parameters.AddWithValue("@ADemail", nADemail)
                Trace.WriteLine(strSql)

                reader = cmd.ExecuteReader
                While reader.Read
                    nADadnr = GCON.syFunktionen.CheckDBNull(reader("ADadnr"), enumObjectType.CaltezoLongInteger)
                    reader.Close()
                    Return nADadnr
                End While
                reader.Close()
                Trace.WriteLine("... ADemail erfolglos")
                ' 3. Versuch über die Kontakte - bei den Sachverständigen darf das Kontaktfenster nicht umgeplaumpelt werden
                cmd.CommandText = "Select ACIadnr from AD_CI LEFT JOIN ADRESSE on AD_CI.ACIadnr = ADRESSE.ADadnr WHERE ACIkontakt = ? AND ADloek<>'*'"
                Trace.WriteLine(cmd.CommandText)

                ' Only CommandText was changed, so the single ? is still bound to nADemail and is
                ' compared with ACIkontakt. With the LEFT JOIN, a contact row with no matching
                ' ADRESSE has a NULL ADloek, which does not pass the <> '*' test, so such rows are
                ' skipped.
                reader = cmd.ExecuteReader
                While reader.Read
                    nADadnr = GCON.syFunktionen.CheckDBNull(reader("ACIadnr"), enumObjectType.CaltezoLongInteger)
                    reader.Close()
                    Return nADadnr
                End While
                reader.Close()
            End If

            ' This block is reached either when no email was given or when every email search
            ' failed.
            If nADxname <> "" Then
                strSql = "Select ADadnr from ADRESSE WHERE ADxname = ? AND ADloek<>'*'"
                cmd = New OleDbCommand(strSql, GCON.syKonstanten.gCnn)
                cmd.Parameters.AddWithValue("@ADxname", nADxname)
                reader = cmd.ExecuteReader
                While reader.Read
                    nADadnr = GCON.syFunktionen.CheckDBNull(reader("ADadnr"), enumObjectType.CaltezoLongInteger)
                    reader.Close()
                    Return nADadnr
                End While
                reader.Close()

                ' The parameter collection from the ADxname command is reused, so this ? is filled
                ' with nADxname, not with nADemail.
                cmd.CommandText = "Select ADadnr from ADRESSE WHERE ADemail = ? AND ADloek<>'*'"
                reader = cmd.ExecuteReader
                While reader.Read
                    nADadnr = GCON.syFunktionen.CheckDBNull(reader("ADadnr"), enumObjectType.CaltezoLongInteger)
                    reader.Close()
                    Return nADadnr
                End While
                reader.Close()

                ' The ? here is likewise bound to nADxname and is compared with ACIkontakt.
                cmd.CommandText = "Select ACIadnr from AD_CI LEFT JOIN ADRESSE on AD_CI.ACIadnr = ADRESSE.ADadnr WHERE ACIkontakt = ? AND ADloek<>'*'"
                reader = cmd.ExecuteReader
                While reader.Read
                    nADadnr = GCON.syFunktionen.CheckDBNull(reader("ACIadnr"), enumObjectType.CaltezoLongInteger)
                    reader.Close()
                    Return nADadnr
                End While
                reader.Close()
            End If

            ' Reaching this line means no query returned a row, or both inputs were empty.
            Return 0
        Catch ex As Exception
            ' After the message is shown, the function returns the 0 it was given at the start.
            ' The failing command's text is included to help locate the failing query.
            MsgBox(ex.ToString & vbCrLf &
                   "Command: " & cmd.CommandText,
                   MsgBoxStyle.Critical, "Fehler in Get_ADadnr")
        End Try


    End Function
    ''' <summary>
    ''' Returns ADbemerkung for one address number, with DBNull mapped by CheckDBNull using the
    ''' string type.
    ''' </summary>
    Public Shared Function GetF_ADbemerkung(ByVal nADadnr As Long) As String
        '==============================================================================
        '
        ' Beschreibung: Liest die ADRESSEn.ADbemerkung anhand der ADRESSEN.ADadnr
        ' Parameter   : 
        ' Rückgabe    : Erstellt am: 25.08.2008
        '==============================================================================


        On Error GoTo Err_GetF_ADadnr

        ' For 0 the function exits before any query, so it returns the String default, Nothing,
        ' rather than "".
        If nADadnr = 0 Then Exit Function

        Dim cmd As OleDbCommand
        Dim nADsube As String
        Dim strSql As String
        Dim reader As OleDbDataReader

        ' nADadnr is a Long, so it is concatenated into the SQL as digits only.
        strSql = "Select ADbemerkung from ADRESSE WHERE ADadnr = " & nADadnr & ";"
        cmd = New OleDbCommand(strSql, GCON.syKonstanten.gCnn)
        reader = cmd.ExecuteReader
        While reader.Read
            nADsube = GCON.syFunktionen.CheckDBNull(reader("ADbemerkung"), enumObjectType.CaltezoString)
            reader.Close()
            Return nADsube
        End While
        ' When no row matches, execution falls through to the exit label and the result stays
        ' Nothing.
        reader.Close()

NormalExit_GetF_ADadnr:

        Exit Function
Err_GetF_ADadnr:
        ' Any runtime error jumps here. The function shows the error number and text, sets the
        ' result to "", and Resume returns to the normal exit label.
        MsgBox(Err.Number & " " & Err.Description,
               MsgBoxStyle.Critical, "Fehler in Get_ADbemerkung")
        GetF_ADbemerkung = ""
        Resume NormalExit_GetF_ADadnr
    End Function
    ''' <summary>
    ''' Works like GetF_ADbemerkung but reads ADdgnr: Nothing for 0 or when no row matches, and ""
    ''' after an error.
    ''' </summary>
    Public Shared Function GetF_ADdgnr(ByVal nADadnr As Long) As String
        '==============================================================================
        '
        ' Beschreibung: Liest die ADRESSEn.ADdgnr anhand der ADRESSEN.ADadnr
        ' Parameter   : 
        ' Rückgabe    : Erstellt am: 25.08.2008
        '==============================================================================

        On Error GoTo Err_GetF_ADadnr

        If nADadnr = 0 Then Exit Function

        Dim cmd As OleDbCommand
        Dim nADsube As String
        Dim strSql As String
        Dim reader As OleDbDataReader

        ' The same digit-only concatenation of the Long key as above.
        strSql = "Select ADdgnr from ADRESSE WHERE ADadnr = " & nADadnr & ";"
        cmd = New OleDbCommand(strSql, GCON.syKonstanten.gCnn)
        reader = cmd.ExecuteReader
        While reader.Read
            nADsube = GCON.syFunktionen.CheckDBNull(reader("ADdgnr"), enumObjectType.CaltezoString)
            reader.Close()
            Return nADsube
        End While
        reader.Close()

NormalExit_GetF_ADadnr:

        Exit Function
Err_GetF_ADadnr:
        MsgBox(Err.Number & " " & Err.Description,
               MsgBoxStyle.Critical, "Fehler in Get_ADsube")
        GetF_ADdgnr = ""
        Resume NormalExit_GetF_ADadnr
    End Function
    ''' <summary>
    ''' Works like the two functions above but reads ADzuskennz.
    ''' </summary>
    Public Shared Function GetF_ADzuskennz(ByVal nADadnr As Long) As String
        '==============================================================================
        '
        ' Beschreibung: Liest die ADRESSEn.ADzuskennz anhand der ADRESSEN.ADadnr
        ' Parameter   : 
        ' Rückgabe    : Erstellt am: 25.08.2008
        '==============================================================================


        On Error GoTo Err_GetF_ADadnr

        If nADadnr = 0 Then Exit Function

        Dim cmd As OleDbCommand
        Dim nADsube As String
        Dim strSql As String
        Dim reader As OleDbDataReader

        strSql = "Select ADzuskennz from ADRESSE WHERE ADadnr = " & nADadnr & ";"
        cmd = New OleDbCommand(strSql, GCON.syKonstanten.gCnn)
        reader = cmd.ExecuteReader
        While reader.Read
            nADsube = GCON.syFunktionen.CheckDBNull(reader("ADzuskennz"), enumObjectType.CaltezoString)
            reader.Close()
            Return nADsube
        End While
        reader.Close()

NormalExit_GetF_ADadnr:

        Exit Function
Err_GetF_ADadnr:
        MsgBox(Err.Number & " " & Err.Description,
               MsgBoxStyle.Critical, "Fehler in Get_ADzuskennz")
        ' The error result is the Boolean False assigned to the String return value, so callers
        ' receive the text "False" rather than "".
        GetF_ADzuskennz = False
        Resume NormalExit_GetF_ADadnr
    End Function
    ''' <summary>
    ''' Returns the ADadnr of the first ADRESSE row matching the given name, and the second name,
    ''' country and postcode where these are filled. It returns 0 when nothing matches or an error
    ''' occurs.
    ''' </summary>
    Public Shared Function Dublette_prüfen(ByVal nName1 As String,
                                           ByVal nName2 As String,
                                           ByVal nLand As String,
                                           ByVal nPlz As String) As Long
        '==============================================================================
        '
        ' Beschreibung: Liesst die ADRESSE.ADadnr zurück, bei der es sich um eine Dublette handelt
        ' Parameter   : name1, name2, land, plz
        ' Rückgabe    : Erstellt am: 30.01.2011
        '==============================================================================

        On Error GoTo Err_Dublette
        Dim cmd As OleDbCommand
        Dim strSql As String
        Dim reader As OleDbDataReader

        ' Each condition uses LIKE. Without wildcards supplied by the caller, it behaves like an
        ' equality test.
        strSql = "Select * from ADRESSE WHERE ADznf1 LIKE ?"
        ' Name2 and postcode are skipped when they are blank after Trim, but the country is
        ' skipped only when it is exactly "".
        If Trim(nName2) <> "" Then strSql = strSql & " AND ADvnf2 LIKE ?"
        If nLand <> "" Then strSql = strSql & " AND ADland LIKE ?"
        If Trim(nPlz) <> "" Then strSql = strSql & " AND ADplz LIKE ?"

        ' OleDb binds ? placeholders by position. The parameters must therefore be added under the
        ' same conditions and in the same order as the clauses above. For example, name1 "Müller",
        ' name2 "", country "DE" and postcode " 12345 " give three placeholders filled with
        ' "Müller", "DE" and "12345".
        cmd = New OleDbCommand(strSql, GCON.syKonstanten.gCnn)
        cmd.Parameters.AddWithValue("@ADznf1", Trim(nName1))
        If Trim(nName2) <> "" Then cmd.Parameters.AddWithValue("@ADvnf2", Trim(nName2))
        If nLand <> "" Then cmd.Parameters.AddWithValue("@ADland", nLand)
        If Trim(nPlz) <> "" Then cmd.Parameters.AddWithValue("@ADplz", Trim(nPlz))
        reader = cmd.ExecuteReader
        While reader.Read
            ' CheckDBNull is asked for a string, and the result is converted implicitly to Long on
            ' assignment.
            Dim lADadnr As Long = GCON.syFunktionen.CheckDBNull(reader("ADadnr"), enumObjectType.CaltezoString)
            reader.Close()
            Return lADadnr
        End While
        ' With no matching row, Exit Function returns the Long default, 0.
        reader.Close()
        Exit Function
Err_Dublette:
        ' After the error message, 0 is returned, the same value as for "no duplicate found".
        MsgBox(Err.Number & " " & Err.Description,
        MsgBoxStyle.Critical, "Fehler in Dublette prüfen")
        Return 0
    End Function


End Class
