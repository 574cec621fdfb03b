Option Explicit On

Imports System.Data.OleDb
Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' Holds KONTOAZ objects read by one of the three loaders and serves them by read position; each
''' loader clears the list first, so only the last load's rows remain.
''' </summary>
Public Class KONTOAZListe

    ''' <summary>
    ''' Keys are the 1-based read order (Long), values are KONTOAZ objects; a SortedList keeps them
    ''' in that order for callers that walk by key.
    ''' </summary>
    Dim lstKONTOAZ As SortedList

    Sub New()
        lstKONTOAZ = New SortedList

    End Sub

    ''' <summary>
    ''' Builds one KONTOAZ per row, with any linked AR row, contract data and payment sums, and
    ''' picks one project per row. gSQLwhere is appended verbatim after the final joins, so it must
    ''' start with its own WHERE or ORDER BY keyword, or be empty. gSQLlimit is not used here.
    ''' </summary>
    Public Sub Load_KONTOAZ_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim I As Long
        Dim gSQL As String
        Dim myOleDbCommand As OleDbCommand
        Dim myOleDbDataReader As OleDbDataReader
        Dim myKONTOAZ As KONTOAZ

        ' Cleared before the query so a failed load leaves no rows from an earlier call; rows read
        ' before an error do stay.
        lstKONTOAZ.Clear()

        ' Any runtime error below jumps to errlist, which shows a message and returns normally, so
        ' the caller gets no exception and sees only the rows added so far.
        On Error GoTo errlist

        ' The inner query A joins each KONTOAZ row to its AR row, KVERTRAG through that AR row,
        ' MVERTRAG directly, and four ADRESSE aliases for both address numbers of each. PJanzahl
        ' counts projects whose space-stripped PJbankiban equals KTAibancrd; KTAprojektnr takes
        ' the first such project. ZLGsumme and ZLGsummeM add the linked ZAHLUNG and MVERTRAG_ZA
        ' amounts for the same KTAid. The outer joins B, C and D pull project data via that IBAN
        ' match, the AR project and the MVERTRAG project.
        gSQL = String.Format("
            SELECT 
                A.*, 
                B.PJprojektnr as bPJprojektnr, B.PJname as bPJname, B.PJkurzzeichen as bPJkurzzeichen, B.PJbereich as bPJbereich, B.PJland as bPJland, 
                C.PJprojektnr as cPJprojektnr, C.PJname as cPJname, C.PJkurzzeichen as cPJkurzzeichen, C.PJbereich as cPJbereich, C.PJland as cPJland, 
                D.PJprojektnr AS dPJprojektnr, D.PJname AS dPJname, D.PJkurzzeichen AS dPJkurzzeichen, D.PJbereich AS dPJbereich, D.PJland AS dPJland
            FROM 
            (SELECT  
                    KONTOAZ.*, 
                    AD1.ADsube as AD1sube, AD2.ADsube as AD2sube, 
                    AD1M.ADsube as AD1Msube, AD2M.ADsube as AD2Msube, 
                    KVERTRAG.KVKtops, MVERTRAG.MVKtops, MVERTRAG.MVKprojektnr, 
                    AR.ARKprojektnr, AR.ARKbelegnummer, AR.ARKdatum, AR.ARKbrutto, 
                    (SELECT COUNT(*) FROM PROJEKT WHERE REPLACE(PJbankiban,' ','') = KONTOAZ.KTAibancrd) as PJanzahl, 
                    (SELECT TOP 1 PJprojektnr FROM PROJEKT WHERE REPLACE(PJbankiban,' ','') = KONTOAZ.KTAibancrd) as KTAprojektnr, 
                    (SELECT SUM(ZLGbetrag) FROM KONTOAZ as KTA LEFT JOIN ZAHLUNG ON KTA.KTAzahlungsnr = ZAHLUNG.ZLGzahlungsnr WHERE KTA.KTAid = KONTOAZ.KTAid) as ZLGsumme, 
                    (SELECT SUM(MVZbetrag) FROM KONTOAZ as KTA LEFT JOIN MVERTRAG_ZA ON KTA.KTAmvzposnr = MVERTRAG_ZA.MVZposnr WHERE KTA.KTAid = KONTOAZ.KTAid) as ZLGsummeM 
                FROM (((((((
                    KONTOAZ 
                    LEFT JOIN AR ON KTAarechnungsnr = ARKarechnungsnr) 
                    LEFT JOIN KVERTRAG ON ARKvertragsnr = KVKvertragsnr) 
                    LEFT JOIN MVERTRAG ON KTAmvertragsnr = MVKvertragsnr) 
                    LEFT JOIN ADRESSE as AD1 ON ARKadnr = AD1.ADadnr) 
                    LEFT JOIN ADRESSE as AD2 ON ARKadnr2 = AD2.ADadnr) 
                    LEFT JOIN ADRESSE as AD1M ON MVKadnr = AD1M.ADadnr) 
                    LEFT JOIN ADRESSE as AD2M ON MVKadnr2 = AD2M.ADadnr)
            ) as A 

            LEFT JOIN PROJEKT As B ON A.KTAprojektnr = B.PJprojektnr 
            LEFT JOIN PROJEKT as C ON ARKprojektnr = C.PJprojektnr 
            LEFT JOIN PROJEKT AS D ON MVKprojektnr = D.PJprojektnr

            {0}", gSQLwhere)

        myOleDbCommand = New OleDbCommand(gSQL, gCnn)
        myOleDbDataReader = myOleDbCommand.ExecuteReader

        Do While myOleDbDataReader.Read
            I = I + 1
            myKONTOAZ = New KONTOAZ

            myKONTOAZ.KTAid = CheckDBNull(myOleDbDataReader.Item("KTAid"), enumObjectType.StrType)
            myKONTOAZ.KTAdatum = CheckDBNull(myOleDbDataReader.Item("KTAdatum"), enumObjectType.DateType)
            myKONTOAZ.KTAibanCrd = CheckDBNull(myOleDbDataReader.Item("KTAibanCrd"), enumObjectType.StrType)
            myKONTOAZ.KTAibanDbt = CheckDBNull(myOleDbDataReader.Item("KTAibanDbt"), enumObjectType.StrType)
            myKONTOAZ.KTAnameDbt = CheckDBNull(myOleDbDataReader.Item("KTAnameDbt"), enumObjectType.StrType)
            myKONTOAZ.KTAvaluta = CheckDBNull(myOleDbDataReader.Item("KTAvaluta"), enumObjectType.DateType)
            myKONTOAZ.KTAbetrag = CheckDBNull(myOleDbDataReader.Item("KTAbetrag"), enumObjectType.CurType)
            myKONTOAZ.KTAtext = CheckDBNull(myOleDbDataReader.Item("KTAtext"), enumObjectType.StrType)
            myKONTOAZ.KTAarechnungsnr = CheckDBNull(myOleDbDataReader.Item("KTAarechnungsnr"), enumObjectType.LngType)
            myKONTOAZ.KTAzahlungsnr = CheckDBNull(myOleDbDataReader.Item("KTAzahlungsnr"), enumObjectType.LngType)
            myKONTOAZ.KTAmvertragsnr = CheckDBNull(myOleDbDataReader.Item("KTAmvertragsnr"), enumObjectType.LngType)
            myKONTOAZ.KTAmvzposnr = CheckDBNull(myOleDbDataReader.Item("KTAmvzposnr"), enumObjectType.LngType)
            myKONTOAZ.KTAoffen = CheckDBNull(myOleDbDataReader.Item("KTAoffen"), enumObjectType.StrType)
            myKONTOAZ.KTAaeda = CheckDBNull(myOleDbDataReader.Item("KTAaeda"), enumObjectType.DateType)
            myKONTOAZ.KTAaeuser = CheckDBNull(myOleDbDataReader.Item("KTAaeuser"), enumObjectType.StrType)
            myKONTOAZ.KTAerda = CheckDBNull(myOleDbDataReader.Item("KTAerda"), enumObjectType.DateType)
            myKONTOAZ.KTAeruser = CheckDBNull(myOleDbDataReader.Item("KTAeruser"), enumObjectType.StrType)

            myKONTOAZ._ARKbelegnummer = CheckDBNull(myOleDbDataReader.Item("ARKbelegnummer"), enumObjectType.StrType)
            myKONTOAZ._ARKdatum = CheckDBNull(myOleDbDataReader.Item("ARKdatum"), enumObjectType.DateType)
            myKONTOAZ._ARKbetrag = CheckDBNull(myOleDbDataReader.Item("ARKbrutto"), enumObjectType.CurType)
            myKONTOAZ._KVKtops = CheckDBNull(myOleDbDataReader.Item("KVKtops"), enumObjectType.StrType)
            myKONTOAZ._KVKtops = CheckDBNull(myOleDbDataReader.Item("KVKtops"), enumObjectType.StrType)
            myKONTOAZ._AD1sube = CheckDBNull(myOleDbDataReader.Item("AD1sube"), enumObjectType.StrType)
            myKONTOAZ._AD2sube = CheckDBNull(myOleDbDataReader.Item("AD2sube"), enumObjectType.StrType)

            myKONTOAZ._ZLGsumme = CheckDBNull(myOleDbDataReader.Item("ZLGsumme"), enumObjectType.CurType)
            myKONTOAZ._ZLGsummeM = CheckDBNull(myOleDbDataReader.Item("ZLGsummeM"), enumObjectType.CurType)

            ' Picks the project in priority order: the AR project (C) when KTAarechnungsnr > 0,
            ' else the MVERTRAG project (D) when KTAmvertragsnr <> 0, else the IBAN project (B)
            ' only if exactly one project matches. Example: arechnungsnr 0, mvertragsnr 0 and
            ' PJanzahl 2 gives empty project fields, even though B was joined to the first of the
            ' two.
            If myKONTOAZ.KTAarechnungsnr > 0 Then
                myKONTOAZ._PJprojektnr = CheckDBNull(myOleDbDataReader.Item("cPJprojektnr"), enumObjectType.LngType)
                myKONTOAZ._PJname = CheckDBNull(myOleDbDataReader.Item("cPJname"), enumObjectType.StrType)
                myKONTOAZ._PJkurzzeichen = CheckDBNull(myOleDbDataReader.Item("cPJkurzzeichen"), enumObjectType.StrType)
                myKONTOAZ._PJbereich = CheckDBNull(myOleDbDataReader.Item("cPJbereich"), enumObjectType.StrType)
                myKONTOAZ._PJland = CheckDBNull(myOleDbDataReader.Item("cPJland"), enumObjectType.StrType)
            Else
                If myKONTOAZ.KTAmvertragsnr <> 0 Then
                    myKONTOAZ._PJprojektnr = CheckDBNull(myOleDbDataReader.Item("dPJprojektnr"), enumObjectType.LngType)
                    myKONTOAZ._PJname = CheckDBNull(myOleDbDataReader.Item("dPJname"), enumObjectType.StrType)
                    myKONTOAZ._PJkurzzeichen = CheckDBNull(myOleDbDataReader.Item("dPJkurzzeichen"), enumObjectType.StrType)
                    myKONTOAZ._PJbereich = CheckDBNull(myOleDbDataReader.Item("dPJbereich"), enumObjectType.StrType)
                    myKONTOAZ._PJland = CheckDBNull(myOleDbDataReader.Item("dPJland"), enumObjectType.StrType)

                    ' For MVERTRAG rows the tops and address fields come from the M columns,
                    ' replacing the values read from the AR join above.
                    myKONTOAZ._KVKtops = CheckDBNull(myOleDbDataReader.Item("MVKtops"), enumObjectType.StrType)
                    myKONTOAZ._AD1sube = CheckDBNull(myOleDbDataReader.Item("AD1Msube"), enumObjectType.StrType)
                    myKONTOAZ._AD2sube = CheckDBNull(myOleDbDataReader.Item("AD2Msube"), enumObjectType.StrType)
                Else
                    ' Requiring exactly one IBAN match avoids tying the row to an arbitrary
                    ' project when several share the account; zero or many matches fall through to
                    ' the blank values.
                    If CheckDBNull(myOleDbDataReader.Item("PJanzahl"), enumObjectType.LngType) = 1 Then
                        myKONTOAZ._PJprojektnr = CheckDBNull(myOleDbDataReader.Item("bPJprojektnr"), enumObjectType.LngType)
                        myKONTOAZ._PJname = CheckDBNull(myOleDbDataReader.Item("bPJname"), enumObjectType.StrType)
                        myKONTOAZ._PJkurzzeichen = CheckDBNull(myOleDbDataReader.Item("bPJkurzzeichen"), enumObjectType.StrType)
                        myKONTOAZ._PJbereich = CheckDBNull(myOleDbDataReader.Item("bPJbereich"), enumObjectType.StrType)
                        myKONTOAZ._PJland = CheckDBNull(myOleDbDataReader.Item("bPJland"), enumObjectType.StrType)
                    Else
                        myKONTOAZ._PJprojektnr = 0
                        myKONTOAZ._PJname = ""
                        myKONTOAZ._PJkurzzeichen = ""
                        myKONTOAZ._PJbereich = ""
                        myKONTOAZ._PJland = ""
                    End If
                End If
            End If

            lstKONTOAZ.Add(I, myKONTOAZ)
        Loop

        myOleDbDataReader.Close()

        ' Leaves before the errlist label so the success path does not run the error handler.
        Return

errlist:
        ' The reader may be Nothing if the command failed before executing, so it is checked
        ' before closing.
        If myOleDbDataReader IsNot Nothing AndAlso Not myOleDbDataReader.IsClosed Then myOleDbDataReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_KONTOAZ")

    End Sub

    Public Sub Load_KONTOAZ_Liste_kurz(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim I As Long
        Dim myOleDbCommand As OleDbCommand
        Dim myOleDbDataReader As OleDbDataReader
        Dim myKONTOAZ As KONTOAZ
        Dim gSQL As String

        lstKONTOAZ.Clear()


        Try
        ' First set: rows whose credit IBAN is not owned by any project with PJprojektart starting
        ' with 'HK' (Hauptkonto is null), joined to the projects sharing that IBAN and filtered to
        ' the given PJsachb.
        gSQL = "SELECT A.* from (SELECT PROJEKT.PJprojektnr, PROJEKT.PJname, PROJEKT.PJsachb, KONTOAZ.*, (SELECT PJprojektnr from PROJEKT where REPLACE(PJbankiban,' ','')= KONTOAZ.KTAibancrd and PJprojektart like 'HK%') as Hauptkonto " & _
            " from KONTOAZ LEFT JOIN PROJEKT on KTAibancrd = REPLACE(PJbankiban,' ','' )  where KTAarechnungsnr = 0 and KTAoffen <> 'N') as A  WHERE PJsachb = ? and Hauptkonto is null  ORDER BY PJprojektnr, KTAdatum"

        myOleDbCommand = New OleDbCommand(gSQL, gCnn)
        ' OleDb binds ? placeholders by position, so the parameter name does not matter. A Nothing
        ' argument is sent as an empty string.
        myOleDbCommand.Parameters.AddWithValue("@PJsachb", If(gSQLwhere, ""))
        myOleDbDataReader = myOleDbCommand.ExecuteReader

        Do While myOleDbDataReader.Read
            I = I + 1
            myKONTOAZ = New KONTOAZ

            myKONTOAZ.KTAdatum = CheckDBNull(myOleDbDataReader.Item("KTAdatum"), enumObjectType.DateType)
            myKONTOAZ.KTAnameDbt = CheckDBNull(myOleDbDataReader.Item("KTAnameDbt"), enumObjectType.StrType)
            myKONTOAZ.KTAbetrag = CheckDBNull(myOleDbDataReader.Item("KTAbetrag"), enumObjectType.CurType)
            myKONTOAZ.KTAtext = CheckDBNull(myOleDbDataReader.Item("KTAtext"), enumObjectType.StrType)

            myKONTOAZ._PJprojektnr = CheckDBNull(myOleDbDataReader.Item("PJprojektnr"), enumObjectType.LngType)
            myKONTOAZ._PJname = CheckDBNull(myOleDbDataReader.Item("PJname"), enumObjectType.StrType)

            lstKONTOAZ.Add(I, myKONTOAZ)
        Loop

        myOleDbDataReader.Close()

        ' Second set: rows whose IBAN belongs to an 'HK' project of the same PJsachb. With the
        ' first query's Hauptkonto filter, a row reaches the list through one of the two queries
        ' and not both.
        gSQL = "SELECT PROJEKT.PJprojektnr, PROJEKT.PJname, PROJEKT.PJsachb, KONTOAZ.* " & _
            " FROM PROJEKT left join KONTOAZ on replace(PJbankiban, ' ','') = KTAibancrd " & _
            " WHERE KTAarechnungsnr = 0 and KTAoffen <> 'N' and PJprojektart like 'HK%' " & _
            " and PJsachb = ? ORDER BY PJprojektnr, KTAdatum"

        myOleDbCommand = New OleDbCommand(gSQL, gCnn)
        myOleDbCommand.Parameters.AddWithValue("@PJsachb", If(gSQLwhere, ""))
        myOleDbDataReader = myOleDbCommand.ExecuteReader

        Do While myOleDbDataReader.Read
            I = I + 1
            myKONTOAZ = New KONTOAZ

            myKONTOAZ.KTAdatum = CheckDBNull(myOleDbDataReader.Item("KTAdatum"), enumObjectType.DateType)
            myKONTOAZ.KTAnameDbt = CheckDBNull(myOleDbDataReader.Item("KTAnameDbt"), enumObjectType.StrType)
            myKONTOAZ.KTAbetrag = CheckDBNull(myOleDbDataReader.Item("KTAbetrag"), enumObjectType.CurType)
            myKONTOAZ.KTAtext = CheckDBNull(myOleDbDataReader.Item("KTAtext"), enumObjectType.StrType)

            myKONTOAZ._PJprojektnr = CheckDBNull(myOleDbDataReader.Item("PJprojektnr"), enumObjectType.LngType)
            myKONTOAZ._PJname = CheckDBNull(myOleDbDataReader.Item("PJname"), enumObjectType.StrType)

            lstKONTOAZ.Add(I, myKONTOAZ)
        Loop

        myOleDbDataReader.Close()


        Catch ex As Exception
            If myOleDbDataReader IsNot Nothing AndAlso Not myOleDbDataReader.IsClosed Then myOleDbDataReader.Close()
            A_BO.PelvetorLog(gSQL & vbCrLf & ex.ToString, "NOTIFY")
            ' The message box has its own empty Catch, so a failure while showing it cannot escape
            ' the handler.
            Try
                MsgBox(ex.ToString, MsgBoxStyle.Critical, "Fehler in Load_KONTOAZ")
            Catch
            End Try
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Overload that appends gSQLwhere verbatim after the LEFT JOIN on the space-stripped IBAN, and
    ''' puts whatever gSQLlimit holds between SELECT and the column list. A row may appear once for
    ''' each project sharing its IBAN.
    ''' </summary>
    Public Sub Load_KONTOAZ_Liste_kurz(ByVal gSQLwhere As String)
        Dim I As Long
        Dim gSQL As String
        Dim myOleDbCommand As OleDbCommand
        Dim myOleDbDataReader As OleDbDataReader
        Dim myKONTOAZ As KONTOAZ

        lstKONTOAZ.Clear()

        ' Same error handling as the full loader: show a message, return normally, and keep the
        ' rows read so far.
        On Error GoTo errlist

        gSQL = "SELECT " & gSQLlimit & " KONTOAZ.*,  PROJEKT.PJprojektnr, PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJbereich, PROJEKT.PJland, PROJEKT.PJsachb " & _
            " from KONTOAZ  LEFT JOIN PROJEKT on KTAibancrd = REPLACE(PJbankiban,' ','') " & _
            gSQLwhere

        myOleDbCommand = New OleDbCommand(gSQL, gCnn)
        myOleDbDataReader = myOleDbCommand.ExecuteReader

        ' Only the IBAN, booking fields and project number and name are copied. The other selected
        ' project columns are read by the query but not stored.
        Do While myOleDbDataReader.Read
            I = I + 1
            myKONTOAZ = New KONTOAZ

            myKONTOAZ.KTAibanCrd = CheckDBNull(myOleDbDataReader.Item("KTAibanCrd"), enumObjectType.StrType)
            myKONTOAZ.KTAdatum = CheckDBNull(myOleDbDataReader.Item("KTAdatum"), enumObjectType.DateType)
            myKONTOAZ.KTAnameDbt = CheckDBNull(myOleDbDataReader.Item("KTAnameDbt"), enumObjectType.StrType)
            myKONTOAZ.KTAbetrag = CheckDBNull(myOleDbDataReader.Item("KTAbetrag"), enumObjectType.CurType)
            myKONTOAZ.KTAtext = CheckDBNull(myOleDbDataReader.Item("KTAtext"), enumObjectType.StrType)

            myKONTOAZ._PJprojektnr = CheckDBNull(myOleDbDataReader.Item("PJprojektnr"), enumObjectType.LngType)
            myKONTOAZ._PJname = CheckDBNull(myOleDbDataReader.Item("PJname"), enumObjectType.StrType)

            lstKONTOAZ.Add(I, myKONTOAZ)
        Loop

        myOleDbDataReader.Close()

        Return

errlist:
        If myOleDbDataReader IsNot Nothing AndAlso Not myOleDbDataReader.IsClosed Then myOleDbDataReader.Close()
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_KONTOAZ")

    End Sub

    ''' <summary>
    ''' The argument is looked up as a list key, which is the 1-based read position given by the
    ''' loaders. The non-generic SortedList returns Nothing for a key it does not hold, and the
    ''' Catch also turns any lookup exception into Nothing.
    ''' </summary>
    Public Function Get_KONTOAZ(ByVal mKTAzahlungsnr As Long) As KONTOAZ

        Try
            Get_KONTOAZ = lstKONTOAZ.Item(mKTAzahlungsnr)
        Catch
            Get_KONTOAZ = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Empties the list without touching the database; Get_KONTOAZ then returns Nothing for every
    ''' key.
    ''' </summary>
    Public Sub Clear_KONTOAZ()

        lstKONTOAZ.Clear()

    End Sub

    ''' <summary>
    ''' Returns the number of loaded rows, which is also the highest key. Assigning a value has no
    ''' effect.
    ''' </summary>
    Public Property Count_KONTOAZ() As Long

        Get
            Count_KONTOAZ = lstKONTOAZ.Count
        End Get

        Set(ByVal Value As Long)


        End Set

    End Property

End Class
