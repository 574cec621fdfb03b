Imports GCON
Public Class GRUPPE_MBRListe
    ''' <summary>
    ''' Holds the rows of the most recent load, keyed by a running number of type Long that starts
    ''' at 1 and grows by one per row read. Enumerating the sorted list therefore gives the rows in
    ''' the order the query returned them. Both loaders clear it first, so each load replaces the
    ''' previous contents.
    ''' </summary>
    Private lstGRUPPE_MBR As New SortedList

    ''' <summary>
    ''' Builds one query over group members and runs it on the shared connection syKonstanten.gCnn.
    ''' Each row becomes a GRUPPE_MBR holding its own columns, selected address, group, project and
    ''' rating fields, stored under its running number. gSQLlimit is placed directly after SELECT,
    ''' for example "TOP 50" or an empty string. gSQLwhere is appended after the FROM clause, so it
    ''' must bring its own WHERE keyword and any ORDER BY.
    ''' </summary>
    Public Sub Load_GRUPPE_MBR_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, Optional ByVal nInner As String = "YES")

        Dim cGRMgruppe As GRUPPE_MBR
        Dim gLfdnr As Long
        Dim gReader As System.Data.OleDb.OleDbDataReader

        ' Clearing comes before the empty-filter check, so a call with no filter still leaves an
        ' empty list rather than the rows of an earlier load.
        lstGRUPPE_MBR.Clear()
        ' Without a filter no query is run at all, which keeps the method from reading the whole
        ' member table.
        If gSQLwhere = "" Then Exit Sub
        Try
            Dim gCmd As System.Data.OleDb.OleDbCommand
            Dim gSQLstring As String
            ' Only the exact value "NO" makes the member-to-address join a LEFT JOIN, so members
            ' with no matching ADRESSE row still appear, with every AD and AD1 column NULL. Any
            ' other value, including the default "YES", uses the INNER JOIN branch below, which
            ' drops such members.
            If nInner = "NO" Then
                ' The column Lib is a correlated subquery: the average of ALBgesamt, cast to
                ' decimal(4,2), over all AD_LB rows for the member's address whose year is at
                ' least the current year minus 3. That covers four calendar years. Ratings of 2.00
                ' and 3.00 in that range give 2.50; no rows give NULL.
                gSQLstring = "SELECT " & gSQLlimit & " GRUPPE_MBR.*, GRUPPE.*, PROJEKT.PJname, PROJEKT.PJkurzzeichen, " &
                         " AD.ADadtype, AD.ADsube, AD.ADfunktion, AD.ADanrede, AD.ADtitel, AD.ADznf1, AD.ADvnf2, AD.ADstrasse, AD.ADland, AD.ADplz, AD.ADort, AD.ADtelp, AD.ADfaxp, AD.ADtelf, AD.ADfaxf, AD.ADmobil1, AD.ADmobil2, AD.ADemail, AD.ADnomail, AD.ADfadnr, AD.ADzustaendig, AD.ADbemerkung, " &
                         " AD1.ADsube as AD1sube, AD1.ADstrasse as AD1strasse, AD1.ADland as AD1land, AD1.ADplz as AD1plz, AD1.ADort as AD1ort, " &
                         " (SELECT AVG(CAST(ALBgesamt as decimal(4,2))) from AD_LB where ALBadnr = GRMadnr and YEAR(ALBdatum) >= YEAR(GETDATE())-3) as Lib " &
                         "  FROM ((((GRUPPE_MBR LEFT JOIN ADRESSE AS AD ON GRUPPE_MBR.GRMadnr = AD.ADadnr) " &
                         " LEFT JOIN GRUPPE on GRUPPE_MBR.GRMhgruppe = GRUPPE.GRPhgruppe AND GRUPPE_MBR.GRMprojektnr = GRUPPE.GRPprojektnr AND GRUPPE_MBR.GRMgruppe = GRUPPE.GRPgruppe) " &
                         " LEFT JOIN PROJEKT on GRUPPE_MBR.GRMprojektnr = PROJEKT.PJprojektnr) " &
                         " LEFT JOIN ADRESSE AS AD1 on AD.ADfadnr = AD1.ADadnr) " &
                         gSQLwhere
            Else
                ' This branch matches the one above except for the INNER JOIN to ADRESSE AS AD.
                ' The column lists must stay aligned with the reads in the loop, because a missing
                ' alias there throws at gReader(...).
                gSQLstring = "SELECT " & gSQLlimit & " GRUPPE_MBR.*, GRUPPE.*, PROJEKT.PJname, PROJEKT.PJkurzzeichen, " &
                         " AD.ADadtype, AD.ADsube, AD.ADfunktion, AD.ADanrede, AD.ADtitel, AD.ADznf1, AD.ADvnf2, AD.ADstrasse, AD.ADland, AD.ADplz, AD.ADort, AD.ADtelp, AD.ADfaxp, AD.ADtelf, AD.ADfaxf, AD.ADmobil1, AD.ADmobil2, AD.ADemail, AD.ADnomail, AD.ADfadnr, AD.ADzustaendig, AD.ADbemerkung, " &
                         " AD1.ADsube as AD1sube, AD1.ADstrasse as AD1strasse, AD1.ADland as AD1land, AD1.ADplz as AD1plz, AD1.ADort as AD1ort, " &
                         " (SELECT AVG(CAST(ALBgesamt as decimal(4,2))) from AD_LB where ALBadnr = GRMadnr and YEAR(ALBdatum) >= YEAR(GETDATE())-3) as Lib " &
                         "  FROM ((((GRUPPE_MBR INNER JOIN ADRESSE AS AD ON GRUPPE_MBR.GRMadnr = AD.ADadnr) " &
                         " LEFT JOIN GRUPPE on GRUPPE_MBR.GRMhgruppe = GRUPPE.GRPhgruppe AND GRUPPE_MBR.GRMprojektnr = GRUPPE.GRPprojektnr AND GRUPPE_MBR.GRMgruppe = GRUPPE.GRPgruppe) " &
                         " LEFT JOIN PROJEKT on GRUPPE_MBR.GRMprojektnr = PROJEKT.PJprojektnr) " &
                         " LEFT JOIN ADRESSE AS AD1 on AD.ADfadnr = AD1.ADadnr) " &
                         gSQLwhere
            End If
            ' ExecuteReader needs syKonstanten.gCnn to be open already, since the method never
            ' opens or closes it.
            gCmd = New System.Data.OleDb.OleDbCommand(gSQLstring, syKonstanten.gCnn)
            gReader = gCmd.ExecuteReader
            Do While gReader.Read
                ' Incremented before the Add, so the first row gets key 1, and keys match the
                ' positions later passed to Get_GRUPPE_MBR.
                gLfdnr = gLfdnr + 1

                cGRMgruppe = New GRUPPE_MBR

                ' Every value goes through CheckDBNull with the type it is meant to have.
                ' LEFT-joined columns that come back NULL are therefore converted instead of
                ' reaching the typed properties as DBNull.
                cGRMgruppe.GRMhgruppe = syFunktionen.CheckDBNull(gReader("GRMhgruppe"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe.GRMprojektnr = syFunktionen.CheckDBNull(gReader("GRMprojektnr"), syKonstanten.enumObjectType.NUMERISCH_T)
                cGRMgruppe.GRMgruppe = syFunktionen.CheckDBNull(gReader("GRMgruppe"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe.GRMadnr = syFunktionen.CheckDBNull(gReader("GRMadnr"), syKonstanten.enumObjectType.NUMERISCH_T)
                cGRMgruppe.GRMzusendekez = syFunktionen.CheckDBNull(gReader("GRMzusendekez"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe.GRMnomail = syFunktionen.CheckDBNull(gReader("GRMnomail"), syKonstanten.enumObjectType.BOOLEAN_T)
                cGRMgruppe.GRMloek = syFunktionen.CheckDBNull(gReader("GRMloek"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe.GRMaeda = syFunktionen.CheckDBNull(gReader("GRMaeda"), syKonstanten.enumObjectType.ADATE_T)
                cGRMgruppe.GRMaeuser = syFunktionen.CheckDBNull(gReader("GRMaeuser"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe.GRMerda = syFunktionen.CheckDBNull(gReader("GRMerda"), syKonstanten.enumObjectType.ADATE_T)
                cGRMgruppe.GRMeruser = syFunktionen.CheckDBNull(gReader("GRMeruser"), syKonstanten.enumObjectType.CHARACTER_T)

                ' The AD columns come from the member's own address row. Under the "NO" branch all
                ' of them may be NULL for members without an address.
                cGRMgruppe._ADadtype = syFunktionen.CheckDBNull(gReader("ADadtype"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADsube = syFunktionen.CheckDBNull(gReader("ADsube"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADfunktion = syFunktionen.CheckDBNull(gReader("ADfunktion"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADanrede = syFunktionen.CheckDBNull(gReader("ADanrede"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADtitel = syFunktionen.CheckDBNull(gReader("ADtitel"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADvnf2 = syFunktionen.CheckDBNull(gReader("ADvnf2"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADznf1 = syFunktionen.CheckDBNull(gReader("ADznf1"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADtelp = syFunktionen.CheckDBNull(gReader("ADtelp"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADfaxp = syFunktionen.CheckDBNull(gReader("ADfaxp"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADtelf = syFunktionen.CheckDBNull(gReader("ADtelf"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADfaxf = syFunktionen.CheckDBNull(gReader("ADfaxf"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADmobil1 = syFunktionen.CheckDBNull(gReader("ADmobil1"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADmobil2 = syFunktionen.CheckDBNull(gReader("ADmobil2"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADemail = syFunktionen.CheckDBNull(gReader("ADemail"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADnomail = syFunktionen.CheckDBNull(gReader("ADnomail"), syKonstanten.enumObjectType.BOOLEAN_T)
                cGRMgruppe._ADfadnr = syFunktionen.CheckDBNull(gReader("ADfadnr"), syKonstanten.enumObjectType.NUMERISCH_T)
                cGRMgruppe._ADzustaendig = syFunktionen.CheckDBNull(gReader("ADzustaendig"), syKonstanten.enumObjectType.NUMERISCH_T)
                cGRMgruppe._ADbemerkung = syFunktionen.CheckDBNull(gReader("ADbemerkung"), syKonstanten.enumObjectType.NUMERISCH_T)


                ' GRUPPE.* is selected, but only these two group columns are copied onto the
                ' object.
                cGRMgruppe._GRPbezeichnung = syFunktionen.CheckDBNull(gReader("GRPbezeichnung"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._GRPauto = syFunktionen.CheckDBNull(gReader("GRPauto"), syKonstanten.enumObjectType.CHARACTER_T)

                ' GRMzusendekez "P" sends the member's own street, country, postcode and town into
                ' the _AD address fields. Any other value, including an empty one, takes them from
                ' AD1, the address that AD.ADfadnr points to. If ADfadnr has no match, those four
                ' fields come from NULL AD1 columns.
                If cGRMgruppe.GRMzusendekez = "P" Then
                    cGRMgruppe._ADstrasse = CheckDBNull(gReader("ADstrasse"), syKonstanten.enumObjectType.CHARACTER_T)
                    cGRMgruppe._ADland = CheckDBNull(gReader("ADland"), syKonstanten.enumObjectType.CHARACTER_T)
                    cGRMgruppe._ADplz = CheckDBNull(gReader("ADplz"), syKonstanten.enumObjectType.CHARACTER_T)
                    cGRMgruppe._ADort = CheckDBNull(gReader("ADort"), syKonstanten.enumObjectType.CHARACTER_T)
                Else
                    cGRMgruppe._ADstrasse = CheckDBNull(gReader("AD1strasse"), syKonstanten.enumObjectType.CHARACTER_T)
                    cGRMgruppe._ADland = CheckDBNull(gReader("AD1land"), syKonstanten.enumObjectType.CHARACTER_T)
                    cGRMgruppe._ADplz = CheckDBNull(gReader("AD1plz"), syKonstanten.enumObjectType.CHARACTER_T)
                    cGRMgruppe._ADort = CheckDBNull(gReader("AD1ort"), syKonstanten.enumObjectType.CHARACTER_T)
                End If

                ' _ADsubeF takes AD1sube from the referenced address first. Only when that is
                ' empty and the member's own ADadtype is "F" is it replaced by the member's own
                ' ADsube. For example, an address of type "F" with no matching ADfadnr ends up
                ' with its own ADsube.
                cGRMgruppe._ADsubeF = CheckDBNull(gReader("AD1sube"), syKonstanten.enumObjectType.CHARACTER_T)
                If cGRMgruppe._ADsubeF.Length = 0 Then
                    If syFunktionen.CheckDBNull(gReader("ADadtype"), syKonstanten.enumObjectType.CHARACTER_T) = "F" Then
                        cGRMgruppe._ADsubeF = syFunktionen.CheckDBNull(gReader("ADsube"), syKonstanten.enumObjectType.CHARACTER_T)
                    End If
                End If

                cGRMgruppe._PJname = syFunktionen.CheckDBNull(gReader("PJname"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._PJkurzzeichen = syFunktionen.CheckDBNull(gReader("PJkurzzeichen"), syKonstanten.enumObjectType.CHARACTER_T)
                ' Lib is the average computed by the SQL subquery, read as a numeric value.
                cGRMgruppe._Lib = syFunktionen.CheckDBNull(gReader("Lib"), syKonstanten.enumObjectType.NUMERISCH_T)

                ' Keys never repeat because gLfdnr rises by one per row, so the Add cannot fail on
                ' a duplicate key.
                lstGRUPPE_MBR.Add(gLfdnr, cGRMgruppe)

            Loop
            ' The reader is closed on the normal path so the shared connection is free for the
            ' next command.
            gReader.Close()
            Exit Sub
        Catch ex As Exception
            ' On any error the rows already added stay in the list, so callers can see a partial
            ' result after the message box. The reader is Nothing if the failure happened before
            ' ExecuteReader returned.
            If gReader IsNot Nothing Then gReader.Close()
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Load_GRUPPE_MBR")

        End Try

    End Sub

    ''' <summary>
    ''' Does the same member load on the connection passed in rather than on syKonstanten.gCnn, and
    ''' that connection must already be open. It differs from the overload above in three ways. It
    ''' always uses the INNER JOIN to ADRESSE. It does not compute Lib, so _Lib keeps whatever value
    ''' a new GRUPPE_MBR starts with. It runs even when gSQLwhere is empty.
    ''' </summary>
    Public Sub Load_GRUPPE_MBR_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String, ByVal nCnnThread As System.Data.OleDb.OleDbConnection)

        Dim cGRMgruppe As GRUPPE_MBR
        Dim gLfdnr As Long
        Dim gReader As System.Data.OleDb.OleDbDataReader
        Dim gCmd As System.Data.OleDb.OleDbCommand
        Dim gSQLstring As String

        lstGRUPPE_MBR.Clear()
        ' Unstructured error handling: any runtime error from here on jumps to L0, which closes
        ' the reader and shows the error number and text.
        On Error GoTo L0

        ' The FROM clause nests only the first two joins in parentheses, while the PROJEKT and AD1
        ' joins follow unparenthesised. The column aliases match those the loop reads, apart from
        ' Lib, which is absent here.
        gSQLstring = "SELECT " & gSQLlimit & " GRUPPE_MBR.*, GRUPPE.*, PROJEKT.PJname, PROJEKT.PJkurzzeichen, " & _
                    " AD.ADadtype, AD.ADsube, AD.ADfunktion, AD.ADanrede, AD.ADtitel, AD.ADznf1, AD.ADvnf2, AD.ADstrasse, AD.ADland, AD.ADplz, AD.ADort, AD.ADtelp, AD.ADfaxp, AD.ADtelf, AD.ADfaxf, AD.ADmobil1, AD.ADmobil2, AD.ADemail, AD.ADnomail, AD.ADfadnr, AD.ADzustaendig, AD.ADbemerkung, " & _
                    " AD1.ADsube as AD1sube, AD1.ADstrasse as AD1strasse, AD1.ADland as AD1land, AD1.ADplz as AD1plz, AD1.ADort as AD1ort " & _
                    " FROM ((GRUPPE_MBR INNER JOIN ADRESSE AS AD ON GRUPPE_MBR.GRMadnr = AD.ADadnr) " & _
                    " LEFT JOIN GRUPPE on GRUPPE_MBR.GRMhgruppe = GRUPPE.GRPhgruppe AND GRUPPE_MBR.GRMprojektnr = GRUPPE.GRPprojektnr AND GRUPPE_MBR.GRMgruppe = GRUPPE.GRPgruppe) " & _
                    " LEFT JOIN PROJEKT on GRUPPE_MBR.GRMprojektnr = PROJEKT.PJprojektnr " & _
                    " LEFT JOIN ADRESSE AS AD1 on AD.ADfadnr = AD1.ADadnr " & _
                    gSQLwhere

        ' The command is bound to nCnnThread, so results come from whatever database and
        ' transaction state that connection carries.
        gCmd = New System.Data.OleDb.OleDbCommand(gSQLstring, nCnnThread)
        gReader = gCmd.ExecuteReader
        Do While gReader.Read
            gLfdnr = gLfdnr + 1

            cGRMgruppe = New GRUPPE_MBR

            cGRMgruppe.GRMhgruppe = syFunktionen.CheckDBNull(gReader("GRMhgruppe"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe.GRMprojektnr = syFunktionen.CheckDBNull(gReader("GRMprojektnr"), syKonstanten.enumObjectType.NUMERISCH_T)
            cGRMgruppe.GRMgruppe = syFunktionen.CheckDBNull(gReader("GRMgruppe"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe.GRMadnr = syFunktionen.CheckDBNull(gReader("GRMadnr"), syKonstanten.enumObjectType.NUMERISCH_T)
            cGRMgruppe.GRMzusendekez = syFunktionen.CheckDBNull(gReader("GRMzusendekez"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe.GRMnomail = syFunktionen.CheckDBNull(gReader("GRMnomail"), syKonstanten.enumObjectType.BOOLEAN_T)
            cGRMgruppe.GRMloek = syFunktionen.CheckDBNull(gReader("GRMloek"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe.GRMaeda = syFunktionen.CheckDBNull(gReader("GRMaeda"), syKonstanten.enumObjectType.ADATE_T)
            cGRMgruppe.GRMaeuser = syFunktionen.CheckDBNull(gReader("GRMaeuser"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe.GRMerda = syFunktionen.CheckDBNull(gReader("GRMerda"), syKonstanten.enumObjectType.ADATE_T)
            cGRMgruppe.GRMeruser = syFunktionen.CheckDBNull(gReader("GRMeruser"), syKonstanten.enumObjectType.CHARACTER_T)

            cGRMgruppe._ADadtype = syFunktionen.CheckDBNull(gReader("ADadtype"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADsube = syFunktionen.CheckDBNull(gReader("ADsube"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADfunktion = syFunktionen.CheckDBNull(gReader("ADfunktion"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADanrede = syFunktionen.CheckDBNull(gReader("ADanrede"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADtitel = syFunktionen.CheckDBNull(gReader("ADtitel"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADvnf2 = syFunktionen.CheckDBNull(gReader("ADvnf2"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADznf1 = syFunktionen.CheckDBNull(gReader("ADznf1"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADtelp = syFunktionen.CheckDBNull(gReader("ADtelp"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADfaxp = syFunktionen.CheckDBNull(gReader("ADfaxp"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADtelf = syFunktionen.CheckDBNull(gReader("ADtelf"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADfaxf = syFunktionen.CheckDBNull(gReader("ADfaxf"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADmobil1 = syFunktionen.CheckDBNull(gReader("ADmobil1"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADmobil2 = syFunktionen.CheckDBNull(gReader("ADmobil2"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADemail = syFunktionen.CheckDBNull(gReader("ADemail"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._ADnomail = syFunktionen.CheckDBNull(gReader("ADnomail"), syKonstanten.enumObjectType.BOOLEAN_T)
            cGRMgruppe._ADfadnr = syFunktionen.CheckDBNull(gReader("ADfadnr"), syKonstanten.enumObjectType.NUMERISCH_T)
            cGRMgruppe._ADzustaendig = syFunktionen.CheckDBNull(gReader("ADzustaendig"), syKonstanten.enumObjectType.NUMERISCH_T)
            cGRMgruppe._ADbemerkung = syFunktionen.CheckDBNull(gReader("ADbemerkung"), syKonstanten.enumObjectType.NUMERISCH_T)

            cGRMgruppe._GRPbezeichnung = syFunktionen.CheckDBNull(gReader("GRPbezeichnung"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._GRPauto = syFunktionen.CheckDBNull(gReader("GRPauto"), syKonstanten.enumObjectType.CHARACTER_T)

            ' Same address rule as in the first overload: "P" uses the member's own address, and
            ' anything else uses the AD1 address reached through ADfadnr.
            If cGRMgruppe.GRMzusendekez = "P" Then
                cGRMgruppe._ADstrasse = CheckDBNull(gReader("ADstrasse"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADland = CheckDBNull(gReader("ADland"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADplz = CheckDBNull(gReader("ADplz"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADort = CheckDBNull(gReader("ADort"), syKonstanten.enumObjectType.CHARACTER_T)
            Else
                cGRMgruppe._ADstrasse = CheckDBNull(gReader("AD1strasse"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADland = CheckDBNull(gReader("AD1land"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADplz = CheckDBNull(gReader("AD1plz"), syKonstanten.enumObjectType.CHARACTER_T)
                cGRMgruppe._ADort = CheckDBNull(gReader("AD1ort"), syKonstanten.enumObjectType.CHARACTER_T)
            End If

            ' Same fallback as above: AD1sube, or the member's own ADsube when AD1sube is empty
            ' and ADadtype is "F".
            cGRMgruppe._ADsubeF = CheckDBNull(gReader("AD1sube"), syKonstanten.enumObjectType.CHARACTER_T)
            If cGRMgruppe._ADsubeF.Length = 0 Then
                If syFunktionen.CheckDBNull(gReader("ADadtype"), syKonstanten.enumObjectType.CHARACTER_T) = "F" Then
                    cGRMgruppe._ADsubeF = syFunktionen.CheckDBNull(gReader("ADsube"), syKonstanten.enumObjectType.CHARACTER_T)
                End If
            End If

            cGRMgruppe._PJname = syFunktionen.CheckDBNull(gReader("PJname"), syKonstanten.enumObjectType.CHARACTER_T)
            cGRMgruppe._PJkurzzeichen = syFunktionen.CheckDBNull(gReader("PJkurzzeichen"), syKonstanten.enumObjectType.CHARACTER_T)

            ' Running-number key again, so positions 1 to Count_GRUPPE_MBR correspond to query
            ' order.
            lstGRUPPE_MBR.Add(gLfdnr, cGRMgruppe)

        Loop
        gReader.Close()
        Exit Sub
L0:
        ' Reached only through On Error GoTo. gReader is Nothing when the error came from building
        ' or executing the command, and rows added before the error remain in the list.
        If gReader IsNot Nothing Then gReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_GRUPPE_MBR")

    End Sub

    ''' <summary>
    ''' Looks the argument up as a running-number key, not as a group code, so valid values run from
    ''' 1 to Count_GRUPPE_MBR. The parameter is declared Long to match the boxed Long keys, because
    ''' the sorted list compares keys of the same type. A key that is not present yields Nothing
    ''' from the indexer.
    ''' </summary>
    Public Function Get_GRUPPE_MBR(ByVal mGRMgruppe As Long) As GRUPPE_MBR
        Try
            ' Any exception raised by the lookup is caught and also turned into Nothing, so
            ' callers must check for Nothing rather than catch errors.
            Return lstGRUPPE_MBR(mGRMgruppe)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the number of rows held from the most recent load, which is 0 after an empty filter
    ''' in the first overload.
    ''' </summary>
    Public Property Count_GRUPPE_MBR() As Long
        Get
            Return lstGRUPPE_MBR.Count
        End Get
        Set(ByVal value As Long)
        End Set
    End Property

End Class
