' Loads one address record from the ADRESSE table through the shared OleDb connection gCnn and
' returns it as a filled ADRESSE object. A single query joins the table to itself, so the row's
' own columns and some columns of the address named in its ADfadnr come back in one pass. The
' linked values go into the underscore-prefixed fields. After the reader is closed, two optional
' lookups through AD_CI add more contact entries. Every failure goes to one handler that shows a
' message box and returns Nothing, so a caller gets the same result for a missing row and for an
' error.
Imports System.Data.OleDb
Imports GCON

Partial Public Class ADRESSE
    ''' <summary>
    ''' Returns a new ADRESSE for nADadnr, or Nothing when no row matches or any error occurs. With
    ''' nMail23 set, it also fills _Mail2 and _Mail3. Shared, as SyreRix and FenviRo call it on the
    ''' type; the other callers call it on an instance.
    ''' </summary>
    Public Shared Function Read_ADRESSE(ByVal nADadnr As Long, Optional nMail23 As Boolean = False) As ADRESSE
        ' Filled only when the query finds a row; otherwise it is replaced by Nothing, which also
        ' decides whether the contact lookups run further down.
        Dim oRead_ADRESSE As New ADRESSE
        Dim cmdADRESSE As OleDbCommand
        ' Starts as Nothing so the error handler can tell whether a reader was ever opened before
        ' it tries to close it.
        Dim drADRESSE As OleDbDataReader = Nothing
        Dim mySql As String

        ' Errors raised by anything below, including the AD_CI calls, jump to ErrHandler, so a
        ' failure in the optional contact lookup discards an address that had already been read.
        On Error GoTo ErrHandler

        ' The number is appended as text. The self-join is LEFT, so a row whose ADfadnr matches no
        ' address is still returned, with every AD1 column null. For example, address 1234 with
        ' ADfadnr 50 gets the street, phone and mail columns of address 50 in the AD1 aliases. If
        ' several rows came back, only the first is used.
        mySql = "SELECT ADRESSE.*, AD1.ADsube as AD1sube, AD1.ADtelf as AD1telf, AD1.ADfaxf as AD1faxf, AD1.ADmobil2 as " &
                "AD1mobil2, AD1.ADemail as AD1email, AD1.ADstrasse as AD1strasse, AD1.ADland as AD1land, AD1.ADplz as " &
                "AD1plz, AD1.ADort as AD1ort, AD1.ADadtype as Ad1adtype FROM ADRESSE LEFT JOIN ADRESSE as AD1 ON ADRESSE.ADfadnr = AD1.ADadnr WHERE ADRESSE.ADadnr = " & nADadnr

        cmdADRESSE = New OleDbCommand(mySql, gCnn)

        drADRESSE = cmdADRESSE.ExecuteReader()
        ' The Boolean result of Read is ignored; HasRows below decides instead, and when there are
        ' no rows no Item call is made.
        drADRESSE.Read()


        If drADRESSE.HasRows = True Then
            ' Each column goes through CheckDBNull with a type tag before any CLng, CInt or CDate
            ' conversion, so a null column yields whatever CheckDBNull returns for that tag.
            oRead_ADRESSE.ADadnr = CLng(CheckDBNull(drADRESSE.Item("ADadnr"), enumObjectType.BigInt))
            oRead_ADRESSE.ADadtype = CheckDBNull(drADRESSE.Item("ADadtype"), enumObjectType.StrType)
            oRead_ADRESSE.ADanrede = CheckDBNull(drADRESSE.Item("ADanrede"), enumObjectType.StrType)
            oRead_ADRESSE.ADbriefa = CheckDBNull(drADRESSE.Item("ADbriefa"), enumObjectType.StrType)
            oRead_ADRESSE.ADtitel = CheckDBNull(drADRESSE.Item("ADtitel"), enumObjectType.StrType)
            oRead_ADRESSE.ADtitelB = CheckDBNull(drADRESSE.Item("ADtitelB"), enumObjectType.StrType)
            oRead_ADRESSE.ADznf1 = CheckDBNull(drADRESSE.Item("ADznf1"), enumObjectType.StrType)
            oRead_ADRESSE.ADvnf2 = CheckDBNull(drADRESSE.Item("ADvnf2"), enumObjectType.StrType)
            oRead_ADRESSE.ADsube = CheckDBNull(drADRESSE.Item("ADsube"), enumObjectType.StrType)
            oRead_ADRESSE.ADstrasse = CheckDBNull(drADRESSE.Item("ADstrasse"), enumObjectType.StrType)
            oRead_ADRESSE.ADstrobjekt = CheckDBNull(drADRESSE.Item("ADstrobjekt"), enumObjectType.StrType)
            oRead_ADRESSE.ADland = CheckDBNull(drADRESSE.Item("ADland"), enumObjectType.StrType)
            oRead_ADRESSE.ADplz = CheckDBNull(drADRESSE.Item("ADplz"), enumObjectType.StrType)
            oRead_ADRESSE.ADort = CheckDBNull(drADRESSE.Item("ADort"), enumObjectType.StrType)
            oRead_ADRESSE.ADzuskennz = CheckDBNull(drADRESSE.Item("ADzuskennz"), enumObjectType.StrType)
            oRead_ADRESSE.ADnomail = CInt(CheckDBNull(drADRESSE.Item("ADnomail"), enumObjectType.TinyInt))
            oRead_ADRESSE.ADledname = CheckDBNull(drADRESSE.Item("ADledname"), enumObjectType.StrType)
            oRead_ADRESSE.ADberuf = CheckDBNull(drADRESSE.Item("ADberuf"), enumObjectType.StrType)
            oRead_ADRESSE.ADtelp = CheckDBNull(drADRESSE.Item("ADtelp"), enumObjectType.StrType)
            oRead_ADRESSE.ADfaxp = CheckDBNull(drADRESSE.Item("ADfaxp"), enumObjectType.StrType)
            oRead_ADRESSE.ADtelf = CheckDBNull(drADRESSE.Item("ADtelf"), enumObjectType.StrType)
            oRead_ADRESSE.ADfaxf = CheckDBNull(drADRESSE.Item("ADfaxf"), enumObjectType.StrType)
            oRead_ADRESSE.ADsipnr = CheckDBNull(drADRESSE.Item("ADsipnr"), enumObjectType.StrType)
            oRead_ADRESSE.ADmobil1 = CheckDBNull(drADRESSE.Item("ADmobil1"), enumObjectType.StrType)
            oRead_ADRESSE.ADmobil2 = CheckDBNull(drADRESSE.Item("ADmobil2"), enumObjectType.StrType)
            oRead_ADRESSE.ADgebdatum = CDate(CheckDBNull(drADRESSE.Item("ADgebdatum"), enumObjectType.DtmType))
            oRead_ADRESSE.ADfamstand = CheckDBNull(drADRESSE.Item("ADfamstand"), enumObjectType.StrType)
            oRead_ADRESSE.ADstaatsb = CheckDBNull(drADRESSE.Item("ADstaatsb"), enumObjectType.StrType)
            oRead_ADRESSE.ADemail = CheckDBNull(drADRESSE.Item("ADemail"), enumObjectType.StrType)
            oRead_ADRESSE.ADinternet = CheckDBNull(drADRESSE.Item("ADinternet"), enumObjectType.StrType)
            oRead_ADRESSE.ADfadnr = CLng(CheckDBNull(drADRESSE.Item("ADfadnr"), enumObjectType.BigInt))
            oRead_ADRESSE.ADbemerkung = CheckDBNull(drADRESSE.Item("ADbemerkung"), enumObjectType.StrType)
            oRead_ADRESSE.ADfoto = CLng(CheckDBNull(drADRESSE.Item("ADfoto"), enumObjectType.BigInt))
            oRead_ADRESSE.ADbankblz = CheckDBNull(drADRESSE.Item("ADbankblz"), enumObjectType.StrType)
            oRead_ADRESSE.ADbank = CheckDBNull(drADRESSE.Item("ADbank"), enumObjectType.StrType)
            oRead_ADRESSE.ADbankbic = CheckDBNull(drADRESSE.Item("ADbankbic"), enumObjectType.StrType)
            oRead_ADRESSE.ADbankkonto = CheckDBNull(drADRESSE.Item("ADbankkonto"), enumObjectType.StrType)
            oRead_ADRESSE.ADbankiban = CheckDBNull(drADRESSE.Item("ADbankiban"), enumObjectType.StrType)
            oRead_ADRESSE.ADfinummer = CheckDBNull(drADRESSE.Item("ADfinummer"), enumObjectType.StrType)
            oRead_ADRESSE.ADuid = CheckDBNull(drADRESSE.Item("ADuid"), enumObjectType.StrType)
            oRead_ADRESSE.ADquelle = CheckDBNull(drADRESSE.Item("ADquelle"), enumObjectType.StrType)
            oRead_ADRESSE.ADfunktion = CheckDBNull(drADRESSE.Item("ADfunktion"), enumObjectType.StrType)
            oRead_ADRESSE.ADxid = CheckDBNull(drADRESSE.Item("ADxid"), enumObjectType.StrType)
            oRead_ADRESSE.ADxname = CheckDBNull(drADRESSE.Item("ADxname"), enumObjectType.StrType)
            oRead_ADRESSE.ADolkentryid = CheckDBNull(drADRESSE.Item("ADolkentryid"), enumObjectType.StrType)
            oRead_ADRESSE.ADzustaendig = CheckDBNull(drADRESSE.Item("ADzustaendig"), enumObjectType.StrType)
            oRead_ADRESSE.ADdoklink = CheckDBNull(drADRESSE.Item("ADdoklink"), enumObjectType.StrType)
            oRead_ADRESSE.ADkonto = CheckDBNull(drADRESSE.Item("ADkonto"), enumObjectType.StrType)
            oRead_ADRESSE.ADkontoDeb = CheckDBNull(drADRESSE.Item("ADkontoDeb"), enumObjectType.StrType)
            oRead_ADRESSE.ADdgnr = CheckDBNull(drADRESSE.Item("ADdgnr"), enumObjectType.StrType)
            oRead_ADRESSE.ADrevCharge = CheckDBNull(drADRESSE.Item("ADrevCharge"), enumObjectType.StrType)
            oRead_ADRESSE.ADgebort = CheckDBNull(drADRESSE.Item("ADgebort"), enumObjectType.StrType)
            oRead_ADRESSE.ADsvnr = CheckDBNull(drADRESSE.Item("ADsvnr"), enumObjectType.StrType)
            oRead_ADRESSE.ADsprache = CheckDBNull(drADRESSE.Item("ADsprache"), enumObjectType.StrType)
            oRead_ADRESSE.ADdsgvo = CheckDBNull(drADRESSE.Item("ADdsgvo"), enumObjectType.StrType)
            oRead_ADRESSE.ADloek = CheckDBNull(drADRESSE.Item("ADloek"), enumObjectType.StrType)
            ' ADaeda and ADerda are assigned without CDate, unlike ADgebdatum, so they rely on
            ' implicit conversion of the CheckDBNull result.
            oRead_ADRESSE.ADaeda = CheckDBNull(drADRESSE.Item("ADaeda"), enumObjectType.DtmType)
            oRead_ADRESSE.ADaeuser = CheckDBNull(drADRESSE.Item("ADaeuser"), enumObjectType.StrType)
            oRead_ADRESSE.ADerda = CheckDBNull(drADRESSE.Item("ADerda"), enumObjectType.DtmType)
            oRead_ADRESSE.ADeruser = CheckDBNull(drADRESSE.Item("ADeruser"), enumObjectType.StrType)

            ' These fields come from the joined AD1 row, that is, the address referenced by
            ' ADfadnr, not from the record itself. The query spells this alias Ad1adtype; the
            ' reader's name lookup falls back to a case-insensitive match, so AD1adtype still
            ' finds it.
            oRead_ADRESSE._ADadtype = CheckDBNull(drADRESSE.Item("AD1adtype"), enumObjectType.StrType)
            oRead_ADRESSE._ADsube = CheckDBNull(drADRESSE.Item("AD1sube"), enumObjectType.StrType)
            oRead_ADRESSE._ADtelf = CheckDBNull(drADRESSE.Item("AD1telf"), enumObjectType.StrType)
            oRead_ADRESSE._ADfaxf = CheckDBNull(drADRESSE.Item("AD1faxf"), enumObjectType.StrType)
            oRead_ADRESSE._ADmobil2 = CheckDBNull(drADRESSE.Item("AD1mobil2"), enumObjectType.StrType)
            oRead_ADRESSE._ADemail = CheckDBNull(drADRESSE.Item("AD1email"), enumObjectType.StrType)
            oRead_ADRESSE._ADstrasse = CheckDBNull(drADRESSE.Item("AD1strasse"), enumObjectType.StrType)
            oRead_ADRESSE._ADland = CheckDBNull(drADRESSE.Item("AD1land"), enumObjectType.StrType)
            oRead_ADRESSE._ADplz = CheckDBNull(drADRESSE.Item("AD1plz"), enumObjectType.StrType)
            oRead_ADRESSE._ADort = CheckDBNull(drADRESSE.Item("AD1ort"), enumObjectType.StrType)

        Else
            oRead_ADRESSE = Nothing
        End If

        ' Closed before the AD_CI lookups run, so no open reader is left on the connection while
        ' further queries are made.
        drADRESSE.Close()

        ''''  Info mail2 und Mail3 
        If nMail23 = True And Not oRead_ADRESSE Is Nothing Then
            Dim readCI As New AD_CI
            ' Each lookup uses a fresh AD_CI instance. When Read_AD_CI returns Nothing, the
            ' matching field keeps its default value.
            readCI = readCI.Read_AD_CI(nADadnr, "003")
            If Not readCI Is Nothing Then
                oRead_ADRESSE._Mail2 = readCI.ACIkontakt
            End If
            readCI = New AD_CI
            readCI = readCI.Read_AD_CI(nADadnr, "004")
            If Not readCI Is Nothing Then
                oRead_ADRESSE._Mail3 = readCI.ACIkontakt
            End If
        End If

        ' The explicit Return keeps the normal path from falling through into ErrHandler.
        Return oRead_ADRESSE

ErrHandler:

        ' The reader is Nothing if the error came from building or executing the command. It is
        ' already closed if the error came from the AD_CI lookups.
        If Not drADRESSE Is Nothing AndAlso Not drADRESSE.IsClosed Then
            drADRESSE.Close()
        End If

        ' The error is shown to the user here and not rethrown, so callers only see Nothing.
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Read_ADRESSE")
        Return Nothing
    End Function

End Class
