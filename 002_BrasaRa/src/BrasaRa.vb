' Imports invoice metadata from XML exports into ER_ELO records. Main reads the database setting
' from an XML config file beside the executable and opens the shared connection. It then processes
' the file named on the command line and every other file in the same folder. ProcessXMLfile turns
' each obj element into one record, resolves the supplier through ADRESSE lookups, and inserts or
' updates by GUID according to the stored status. Afterwards each XML file is moved into a
' Processed subfolder, and non-XML files are deleted. The module fields xFI, xDirProcessed and
' xNamProcessed are rewritten for every file, so they only describe the file currently being
' handled.
Imports System.IO
Imports System.Threading
Imports CALTEZO
Imports GCON
Imports System.Globalization
Imports System.Xml
Imports System.Text
Imports System.Data.OleDb
Imports System.Diagnostics
Imports System.Text.RegularExpressions

Module BrasaRa

    Private dbconn As New dbConnection
    Private PelvetorDB As String
    Private sqlDB() As String
    ''' <summary>
    ''' Set when any second command-line argument is given; it only switches which connection string
    ''' the supplier updates use.
    ''' </summary>
    Private xDebugMode As Boolean
    Private pXMLfile As String
    Private xLogfile As String
    Private xFI As FileInfo
    Private xDirProcessed As String
    Private xNamProcessed As String
    ''' <summary>
    ''' Accepted layouts for every date value, tried in order: eight digits for a date alone, or
    ''' fourteen digits with time of day, always parsed with the invariant culture.
    ''' </summary>
    Private DateFormats() As String = {"yyyyMMdd", "yyyyMMddHHmmss"}
    Private xExcludes

    ''' <summary>
    ''' Returns without logging when no argument is given or the named file is missing, because the
    ''' log path is only set after those checks.
    ''' </summary>
    Sub Main(xArgs() As String)
        If xArgs.Length = 0 Then
            Exit Sub
        End If

        If xArgs.Length > 1 Then xDebugMode = True
        pXMLfile = xArgs(0)

        If Not syFunktionen.FileExists(pXMLfile) Then
            Exit Sub
        End If

        xLogfile = AppDomain.CurrentDomain.BaseDirectory + "Pelvetor-ELO-Import.log"

        Dim xDoc = New XmlDocument
        Try
            xDoc.Load(AppDomain.CurrentDomain.BaseDirectory + "Pelvetor-ELO-Import.ini")
            ' The config needs root element Pelvetor with child Pelvetor-DB; if either is missing,
            ' a NullReferenceException lands in the Catch and ends the run.
            PelvetorDB = xDoc("Pelvetor")("Pelvetor-DB").InnerText
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
            Call Logfill("Fehler in Konfigurationsdatei Pelvetor-ELO-Import.ini", xLogfile)
            Call Logfill(ex.ToString, xLogfile)
            Exit Sub
        End Try

        sqlDB = PelvetorDB.Split("|")

        ' A value "server|database" splits into two parts: the server goes to the global setting
        ' and the database is opened in "S" mode. Any other value, including one with more pipes,
        ' is passed whole in "A" mode.
        If sqlDB.Length = 2 Then
            syKonstanten.gSQLserver = sqlDB(0)
            dbconn.Connect(sqlDB(1), "S")
        Else
            dbconn.Connect(PelvetorDB, "A")
        End If

        If syKonstanten.gCnn.State <> ConnectionState.Open Then
            ' Password values are masked before logging, e.g. "Pwd=abc;" becomes "Pwd=***;"; If()
            ' turns a null connection string into an empty one.
            Call Logfill("FEHLER: Datenbank konnte nicht geöffnet werden: " + Regex.Replace(If(syKonstanten.gCnn.ConnectionString, ""), "(Password|Pwd)\s*=[^;]*", "$1=***", RegexOptions.IgnoreCase), xLogfile)
            Exit Sub
        End If

        If syKonstanten.gWinUser = "" Then syKonstanten.gWinUser = "*ELO-Import"
        A_BO.InitCodetabelle("")
        Parameter.Standardwerte_initialisieren()
        Thread.Sleep(3000)

        ' EndsWith is case-sensitive here, so only a lowercase ".xml" ending is processed; "X.XML"
        ' would be deleted like any other file.
        If pXMLfile.EndsWith(".xml") Then
            ProcessXMLfile(pXMLfile)
        Else
            ' Ist gar keine XML-Datei, daher löschen
            Call syFunktionen.FileDelete(pXMLfile)
        End If
        ' The whole folder is then swept with Dir. Entries already moved or deleted by earlier
        ' calls fail the existence check and are skipped. Without a directory attribute Dir lists
        ' files only, so the Processed subfolder is not entered.
        xFI = New FileInfo(pXMLfile)
        Dim xDat As String = Dir(xFI.DirectoryName + "\" + "*.*")
        Do While Len(xDat) <> 0
            If Not syFunktionen.FileExists(xFI.DirectoryName + "\" + xDat) Then
            ElseIf xDat.EndsWith(".xml") Then
                Call ProcessXMLfile(xFI.DirectoryName + "\" + xDat)
            Else
                ' Ist gar keine XML-Datei, daher löschen
                Call syFunktionen.FileDelete(xFI.DirectoryName + "\" + xDat)
            End If
            ' Dir() without an argument continues the enumeration started above and returns an
            ' empty string when nothing remains, which ends the loop.
            xDat = Dir()
        Loop

    End Sub

    ''' <summary>
    ''' A file that stays locked or fails to parse is left in place. Any other file ends up in
    ''' Processed, with ".error" appended when an exception stopped the object loop.
    ''' </summary>
    Private Sub ProcessXMLfile(xXMLfile As String)
        If Not FileReadyToRead(xXMLfile, 10) Then
            Logfill("Datei " & xXMLfile & " ist nicht exklusiv verfügbar.", xLogfile)
            EventLog.WriteEntry("ELO-Import", "Datei " & xXMLfile & " ist nicht exklusiv verfügbar.")
            Exit Sub
        End If

        ' These module fields are set before parsing so that the move at the end and the log lines
        ' use this file's name.
        xFI = New FileInfo(xXMLfile)
        xDirProcessed = xFI.DirectoryName + "\" + "Processed" + "\"
        xNamProcessed = xDirProcessed + xFI.Name

        Dim xDoc = New XmlDocument()
        Try
            Using xFSreader As New StreamReader(xXMLfile, System.Text.Encoding.UTF8)
                xDoc.Load(xFSreader)
            End Using
        Catch ex As Exception
            Call Logfill("Fehler beim Verarbeiten der Datei " + xXMLfile + vbCrLf + ex.ToString, xLogfile)
            EventLog.WriteEntry("ELO-Import", "Fehler beim Verarbeiten der Datei " + xXMLfile + vbCrLf + ex.ToString)
            Exit Sub
        End Try

        Try
            Dim xRoot = xDoc.DocumentElement
            ' "//obj" finds obj elements at any depth. A missing guid, desc or idate node or
            ' attribute throws a NullReferenceException, which aborts the rest of the file and
            ' marks it .error; records already written stay written.
            For Each xObj As XmlNode In xRoot.SelectNodes("//obj")
                ' Every <obj> starts from a new record, so no value of one invoice carries over to the next.
                Dim r As New ER_ELO
                Dim xFirma As String = ""

                ' Any folder path containing "test", in any letter case, flags the record as test
                ' data.
                If xFI.DirectoryName.ToLower.Contains("test") Then r.ELOtest = "J"

                Dim xGuid = xObj.Attributes("guid").Value
                Debug.WriteLine($"GUID: {xGuid}")
                r.ELOid = xGuid

                Dim xDescNode = xObj.SelectSingleNode("desc")
                Dim xDesc = xDescNode.Attributes("value").Value
                Debug.WriteLine($"Beschreibung: {xDesc}")
                r.ELOkurzbezeichnung = xDesc

                Dim xIdate = xObj.SelectSingleNode("idate")
                Dim xAblageDatum = xIdate.Attributes("value").Value
                Debug.WriteLine($"Datum: {xAblageDatum}")

                ' When parsing fails, TryParseExact leaves ELOablage at DateTime.MinValue.
                DateTime.TryParseExact(xAblageDatum, DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, r.ELOablage)

                ' Each index element is matched by its name attribute. Unknown names and the empty
                ' cases are ignored, and a repeated name overwrites the earlier value.
                Dim xIndices = xObj.SelectNodes("indexlist/index")
                Debug.WriteLine("Indizes:")
                For Each xIndex As XmlNode In xIndices
                    Dim xName = xIndex.Attributes("name").Value
                    Dim xValue = Trim(xIndex.Attributes("value").Value)
                    Debug.WriteLine($"  {xName}: {xValue}")
                    If xValue Is Nothing Then Continue For

                    With r
                        Select Case xName
                            Case "S_BARCODE"
                                ' ELObarcode kann Zahl, Buchstaben und auch "-" enthalten
                                Try
                                    ' Replacing "DE" with "9" lets prefixed barcodes parse as
                                    ' numbers, e.g. "DE4711" becomes 94711. Anything still
                                    ' non-numeric, such as a barcode with "-", leaves ELObarcode
                                    ' at 0, because TryParse sets zero on failure.
                                    xValue = xValue.Replace("DE", "9") ' ein 9 ist okay
                                Catch
                                End Try
                                Integer.TryParse(xValue, .ELObarcode)
                            Case "S_RESPONSIBLE"
                                .ELObenutzer = xValue
                            Case "S_INVOICE_DATE"
                                DateTime.TryParseExact(xValue, DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, .ELOredat)
                            Case "S_INVOICE_RECEIPT_DATE"
                                DateTime.TryParseExact(xValue, DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, r.ELOdatum)
                            Case "S_DUE_DATE"
                                DateTime.TryParseExact(xValue, DateFormats, CultureInfo.InvariantCulture, DateTimeStyles.None, .ELOfällig)
                            Case "S_INCOMING_INV_NO"
                                .ELOrenr = xValue
                            Case "S_INCOMING_INV_INTERN_NO"
                            Case "S_ACCOUNTING_STATUS"
                            Case "S_APPROVAL_STATUS"
                                .ELOappstatus = xValue
                            Case "S_PAYMENT_STATUS"
                            Case "S_PAID_ON"
                            Case "S_INVOICE_NETTO_AMOUNT"
                                ' Commas become dots, so "1234,56" parses as 1234.56 under the
                                ' invariant culture.
                                Decimal.TryParse(xValue.Replace(",", "."), NumberStyles.Any, CultureInfo.InvariantCulture, .ELOnetto)
                            Case "S_AMOUNT_TO_BE_PAID"
                            Case "S_CURRENCY"
                                .ELOwcd = xValue
                            Case "S_COMMENT"
                                .ELOkommentar = xValue.Replace("""", "'")
                            Case "S_COMPANY_NO"
                                .ELOfirma = xValue
                            Case "S_COMPANY_TITLE"
                            Case "S_PROJECT_NO"
                                Integer.TryParse(xValue, .ELOprojektnr)
                            Case "S_PROJECT_TITLE"
                            Case "S_SUPPLIER_NO"
                                Integer.TryParse(xValue, .ELOadnr)
                            Case "S_SUPPLIER_TITLE"
                                ' The title is cut to 50 characters. When the original was longer,
                                ' the cut moves back to the last space so no word is split: a
                                ' 60-character name whose 50th character falls mid-word loses that
                                ' partial word. xFirma keeps the full title for the name-based
                                ' update below.
                                .ELOsube = xValue.Replace("""", "'").Substring(0, Math.Min(50, xValue.Length))
                                If xValue.Length > 50 And .ELOsube.Contains(" ") Then .ELOsube = .ELOsube.Substring(0, .ELOsube.LastIndexOf(" "c))
                                xFirma = xValue
                            Case "WF_RESPONSIBLE_STATUS"
                            Case "WF_STATUS"
                            Case Else
                        End Select
                    End With
                Next

                ' A receipt date that is missing, unparsable or earlier than the cutoff falls back
                ' to the filing date taken from idate.
                If r.ELOdatum < #1/1/2000# Then r.ELOdatum = r.ELOablage
                ' Every parsed record starts in status "0" with both numbers zeroed. The branch
                ' taken further down depends on the stored status, not this one.
                r.ELOstatus = "0"
                r.ELOwvnr = 0
                r.ELOposnr = 0

                Dim LIEFv As ADRESSE = New ADRESSE
                ' Supplier resolution runs in up to three steps: by number, by number again after
                ' flagging the Lieferanten row, and by name after flagging by the full title. A
                ' hit replaces the number and short name with the stored address values.
                LIEFv = LIEFv.Read_ADRESSE_KRED(r.ELOadnr)
                If LIEFv Is Nothing Then
                    If r.ELOadnr > 0 Then
                        ' LIEFv bei Mutter-Mandant korrigieren und neu einlesen
                        Dim xConnectionPelvetor As OleDbConnection
                        ' Debug mode only chooses the other connection string; both point at the
                        ' Projektcontrolling catalog.
                        If xDebugMode Then
                            xConnectionPelvetor = New OleDbConnection("Provider=SQLOLEDB;Data Source=sql01.example\sqlserver;Initial Catalog=Projektcontrolling;Persist Security Info=False;User ID=pelvetor;Password=<password>;")
                        Else
                            xConnectionPelvetor = New OleDbConnection("Provider=SQLOLEDB;Data Source=app01.example\TOOLS;Initial Catalog=Projektcontrolling;Integrated Security=SSPI;")
                        End If
                        ' OleDb binds ? placeholders by position, so the single parameter fills
                        ' it, and the supplier number is sent as text.
                        Using myCmdPelvetor As OleDbCommand = New OleDbCommand("UPDATE Lieferanten SET is_transferred_to_pelvetor = 1 WHERE LiefNr = ?", xConnectionPelvetor)
                            myCmdPelvetor.Parameters.AddWithValue("?", r.ELOadnr.ToString)
                            Debug.WriteLine(myCmdPelvetor.CommandText)
                            Try
                                xConnectionPelvetor.Open()
                                Dim i As Integer = myCmdPelvetor.ExecuteNonQuery
                                Debug.WriteLine($"{i} Zeile(n) aktualisiert.")
                                If i > 0 Then Logfill($"Lieferant über Nummer <{r.ELOadnr}> importiert", xLogfile)
                            Catch ex As Exception
                                Logfill(ex.ToString, xLogfile)
                                Debug.WriteLine("Fehler:  " + ex.Message)
                            End Try
                        End Using
                        xConnectionPelvetor.Dispose()
                        xConnectionPelvetor = Nothing

                        ' The lookup is repeated once right after the update, with no wait. If it
                        ' still fails, the number is reset to 0 so the name-based step below runs.
                        LIEFv = New ADRESSE
                        LIEFv = LIEFv.Read_ADRESSE_KRED(r.ELOadnr)
                        If Not LIEFv Is Nothing Then
                            r.ELOadnr = LIEFv.ADadnr
                            r.ELOsube = LIEFv.ADsube
                        Else
                            r.ELOadnr = 0
                        End If
                    End If
                Else
                    r.ELOadnr = LIEFv.ADadnr
                    r.ELOsube = LIEFv.ADsube
                End If
                ' Reached both when no supplier number came in and when the number could not be
                ' resolved above.
                If r.ELOadnr = 0 Then
                    Dim xConnectionPelvetor As OleDbConnection
                    If xDebugMode Then
                        xConnectionPelvetor = New OleDbConnection("Provider=SQLOLEDB;Data Source=sql01.example;Initial Catalog=Projektcontrolling;Persist Security Info=False;User ID=pelvetor;Password=<password>;")
                    Else
                        xConnectionPelvetor = New OleDbConnection("Provider=SQLOLEDB;Data Source=app01.example\TOOLS;Initial Catalog=Projektcontrolling;Integrated Security=SSPI;")
                    End If
                    Using myCmdPelvetor As OleDbCommand = New OleDbCommand("UPDATE Lieferanten SET is_transferred_to_pelvetor = 1 WHERE LiefName = ?", xConnectionPelvetor)
                        myCmdPelvetor.Parameters.AddWithValue("?", xFirma)
                        Debug.WriteLine(myCmdPelvetor.CommandText)
                        Debug.WriteLine(myCmdPelvetor.Parameters.ToString)
                        Try
                            xConnectionPelvetor.Open()
                            Dim i As Integer = myCmdPelvetor.ExecuteNonQuery
                            Debug.WriteLine($"{i} Zeile(n) aktualisiert.")
                            If i > 0 Then Logfill($"Lieferant über Name <{xFirma}> importiert", xLogfile)
                        Catch ex As Exception
                            Logfill(ex.ToString, xLogfile)
                            Debug.WriteLine("Fehler: " + ex.Message)
                        End Try
                    End Using
                    xConnectionPelvetor.Dispose()
                    xConnectionPelvetor = Nothing

                    LIEFv = New ADRESSE
                    ' The name lookup uses the truncated ELOsube, while the update above matched
                    ' the full xFirma. If both fail, the record is saved with supplier number 0.
                    LIEFv = LIEFv.Read_ADRESSE_Name(r.ELOsube)
                    If Not LIEFv Is Nothing Then
                        r.ELOadnr = LIEFv.ADadnr
                        r.ELOsube = LIEFv.ADsube
                    End If
                End If

                Dim rr As New ER_ELO
                ' Existing records are found by the ELO GUID, so the same object arriving in a
                ' later file updates the record instead of inserting it.
                rr = rr.Read_ER_ELO(r.ELOid)

                If rr Is Nothing Then
                    ' Remarks start with a "dd.MM.yyyy | HH:mm | " stamp plus invoice number and
                    ' barcode. Later imports append a new stamped line after a CRLF, building a
                    ' history.
                    r.ELObemerkungen = $"{Now.ToString("dd.MM.yyyy | HH:mm | ")} {r.ELOrenr} / {r.ELObarcode} importiert"
                    Call r.Insert_ER_ELO(r)
                    Call Logfill($"{xFI.Name} - {r.ELObarcode} importiert", xLogfile)
                Else

                    ' The stored status decides the outcome: "0" takes the new data, "9" takes it
                    ' and reopens the record as "0", and any other status keeps the stored record
                    ' and only appends a remark.
                    Select Case rr.ELOstatus

                        Case "0" ' Duplikat

                            r.ELObemerkungen = $"{rr.ELObemerkungen}{vbCrLf}{Now.ToString("dd.MM.yyyy | HH:mm | ")} {r.ELOrenr} / {r.ELObarcode} importiert (Duplikat)"
                            ' Creator user and date are copied from the stored row, so an update
                            ' keeps the original creation data.
                            r.ELOeruser = rr.ELOeruser
                            r.ELOerda = rr.ELOerda
                            Call r.Update_ER_ELO(r)
                            Call Logfill($"{xFI.Name} - {r.ELObarcode} importiert (Duplikat)", xLogfile)
                            Continue For

                        Case "1"

                            ' The stored record replaces the new data entirely, so only the
                            ' appended remark changes, and the invoice number and barcode in that
                            ' remark are the stored ones.
                            r = rr
                            r.ELObemerkungen = $"{rr.ELObemerkungen}{vbCrLf}{Now.ToString("dd.MM.yyyy | HH:mm | ")} {r.ELOrenr} / {r.ELObarcode} nicht importiert (Status)"
                            Call r.Update_ER_ELO(r)
                            Call Logfill($"{xFI.Name} - {r.ELObarcode} nicht importiert (Status)", xLogfile)
                            Continue For

                        Case "9" ' wiedereinstellen

                            r.ELOstatus = "0"
                            r.ELOeruser = rr.ELOeruser
                            r.ELOerda = rr.ELOerda

                            r.ELObemerkungen = $"{rr.ELObemerkungen}{vbCrLf}{Now.ToString("dd.MM.yyyy | HH:mm | ")} {r.ELOrenr} / {r.ELObarcode} erneut importiert"
                            Call r.Update_ER_ELO(r)
                            Call Logfill($"{xFI.Name} - {r.ELObarcode} importiert (reaktiviert)", xLogfile)
                            Continue For

                        Case Else

                            r = rr
                            r.ELObemerkungen = $"{rr.ELObemerkungen}{vbCrLf}{Now.ToString("dd.MM.yyyy | HH:mm | ")} {r.ELOrenr} / {r.ELObarcode} nicht importiert (Status)"
                            Call r.Update_ER_ELO(r)
                            Call Logfill($"{xFI.Name} - {r.ELObarcode} nicht importiert (Status ungültig)", xLogfile)

                    End Select

                End If

            Next

        Catch ex As Exception
            Call Logfill("Fehler beim Verarbeiten der Datei " & xXMLfile, xLogfile)
            Call Logfill(ex.ToString, xLogfile)
            EventLog.WriteEntry("ELO-Import", "Fehler beim Verarbeiten der Datei " & xXMLfile + vbCrLf + ex.ToString)
            ' Records written before the failure remain in the database; only the target file name
            ' gets the suffix.
            xNamProcessed += ".error"
        End Try

        Try
            ' CreateDirectory does nothing when the folder already exists; File.Move fails when
            ' the target name is taken, which the Catch handles.
            Directory.CreateDirectory(xDirProcessed)
            File.Move(xXMLfile, xNamProcessed)
        Catch ex As Exception
            ' This matches the German and English Windows messages and Mono's message for a target
            ' that already exists. The move is then retried with a time suffix, e.g.
            ' "name.xml.Duplikat_143015".
            If ex.ToString.ToLower.Contains("nicht erstellt") Or
                    ex.ToString.ToLower.Contains("cannot") Or ex.ToString.ToLower.Contains("already exists") Then
                Try
                    File.Move(xXMLfile, xNamProcessed + ".Duplikat_" + Now.ToString("HHmmss"))
                Catch ex2 As Exception
                    Logfill(String.Format("Fehler beim verschieben von {0} nach {1}", xXMLfile, xNamProcessed), xLogfile)
                    Logfill(ex2.ToString, xLogfile)
                End Try
            Else
                Logfill(String.Format("Fehler beim verschieben von {0} nach {1}", xXMLfile, xNamProcessed), xLogfile)
                Logfill(ex.ToString, xLogfile)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Tries to open the file for reading up to maxDuration times, sleeping one second after each
    ''' failure, and returns True on the first success. With 10, it gives up after about ten
    ''' seconds.
    ''' </summary>
    Private Function FileReadyToRead(filePath As String, maxDuration As Integer) As Boolean

        Dim n As Integer = 0

        While n < maxDuration
            n += 1
            Try
                Using sr As New StreamReader(filePath)
                    Return True
                End Using
            Catch
                Thread.Sleep(1000)
            End Try
        End While

        Return False

    End Function

    ''' <summary>
    ''' Appends a line "date&lt;TAB&gt;time&lt;TAB&gt;message" using the current culture's short
    ''' date and long time; an empty message writes a single space. Once the log passes 10,000,000
    ''' bytes it is deleted and restarted by this same call. Any I/O failure goes to the Windows
    ''' event log under source ELO-Import instead of being raised.
    ''' </summary>
    Private Sub Logfill(lMsgText As String, logfile As String)
        Try
            If File.Exists(logfile) Then
                Dim fi As New FileInfo(logfile)
                If fi.Length > 10000000 Then
                    fi.Delete()
                End If
            End If
        Catch ex As Exception
            EventLog.WriteEntry("ELO-Import", ex.ToString)
        End Try
        Try
            If Not File.Exists(logfile) Then
                Dim objSW As StreamWriter
                objSW = New StreamWriter(logfile)
                If lMsgText.Length > 0 Then
                    objSW.WriteLine(Now.ToShortDateString + vbTab + Now.ToLongTimeString + vbTab + lMsgText)
                Else
                    objSW.WriteLine(" ")
                End If
                objSW.Close()
            Else
                Dim sWrite As StreamWriter
                sWrite = File.AppendText(logfile)
                If lMsgText.Length > 0 Then
                    sWrite.WriteLine(Now.ToShortDateString + vbTab + Now.ToLongTimeString + vbTab + lMsgText)
                Else
                    sWrite.WriteLine(" ")
                End If
                sWrite.Close()
            End If
        Catch ex As Exception
            EventLog.WriteEntry("ELO-Import", ex.ToString)
        End Try
    End Sub

End Module
