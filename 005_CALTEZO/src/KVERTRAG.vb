Option Explicit

Imports GCON.syKonstanten
Imports GCON.syFunktionen

''' <summary>
''' One row of table KVERTRAG. The class serves both as the record and as its data access: the
''' instance methods take the contract to work on as an argument instead of using their own fields.
''' All statements run on the shared connection gCnn. The public methods show errors in a message
''' box and report them as False, 0 or Nothing instead of raising them, so callers must check the
''' result.
''' </summary>
Public Class KVERTRAG
    ''' <summary>
    ''' Every UPDATE and the DELETE select their row by this number, through "WHERE KVKvertragsnr =
    ''' " and the number as text. Insert_KVERTRAG writes it exactly as given, so a new object needs
    ''' its number set before it is inserted.
    ''' </summary>
    Private mKVKvertragsnr As Long
    ''' <summary>
    ''' The first of three address numbers. Read_KVERTRAG joins KVKadnr, KVKadnr2 and KVKadnr3 each
    ''' to its own copy of ADRESSE, while GetF_Käufer joins only the first two.
    ''' </summary>
    Private mKVKadnr As Long
    Private mKVKadnr2 As Long
    Private mKVKadnr3 As Long
    Private mKVKvertragsart As String
    ''' <summary>
    ''' A Date field starts at the language default, midnight of 1 January 0001, until Read_KVERTRAG
    ''' or a caller sets it. The same holds for every other Date field in this class.
    ''' </summary>
    Private mKVKdatum As Date
    Private mKVKvorlagenr As Long
    Private mKVKzpname As String
    Private mKVKsteuertyp As String
    Private mKVKwbf As String
    ''' <summary>
    ''' Kept as Decimal in both the field and the property, unlike the Double-backed amounts further
    ''' down. It still passes through StrFld before it is bound.
    ''' </summary>
    Private mKVKmwstproz As Decimal
    Private mKVKbesonderes As String
    ''' <summary>
    ''' Free text rather than a Date. Update_KVERTRAG_Summen writes it together with the two status
    ''' values and the nine amount columns.
    ''' </summary>
    Private mKVKletztzahltermin As String
    ''' <summary>
    ''' The four numbers starting here have their own writer, Update_KVERTRAG_GF, in addition to the
    ''' full Update and Insert.
    ''' </summary>
    Private mKVKvvgfnummer As Long
    Private mKVKvvgfnrpos As Long
    Private mKVKkvgfnummer As Long
    Private mKVKkvgfnrpos As Long
    Private mKVKthbankbez As String
    Private mKVKthbank As String
    Private mKVKthbic As String
    Private mKVKthiban As String
    Private mKVKthkonto As String
    Private mKVKthkontobez As String
    ''' <summary>
    ''' Read_KVERTRAG joins this to PROJEKT.PJprojektnr, and Sum_KVERTRAG counts rows by it.
    ''' </summary>
    Private mKVKprojektnr As Long
    Private mKVKstatus As String
    ''' <summary>
    ''' Both this numeric status and the text status KVKstatus above are written by Update_KVERTRAG
    ''' and by Update_KVERTRAG_Summen.
    ''' </summary>
    Private mKVKstatusIR As Long
    Private mKVKunterschrift As Date
    Private mKVKpar40ra As Date
    Private mKVKgrundbuch As Date
    Private mKVKuebergabe As Date
    Private mKVKbezeichnung As String
    Private mKVKbemerkungen As String
    Private mKVKglvertrag As String
    Private mKVKglrecht As String
    Private mKVKkunde As String
    Private mKVKrabatt As Decimal
    Private mKVKskonto As Decimal
    Private mKVKskontotage As Long
    Private mKVKzahlziel As Long
    ''' <summary>
    ''' These amounts are held as Double but exposed as Decimal properties, so every get and set
    ''' converts between the two types.
    ''' </summary>
    Private mKVKnetto As Double
    Private mKVKmwst As Double
    Private mKVKbrutto As Double
    Private mKVKnettoMP As Double
    Private mKVKmwstMP As Double
    Private mKVKbruttoMP As Double
    Private mKVKnettoRE As Double
    Private mKVKmwstRE As Double
    Private mKVKbruttoRE As Double
    ''' <summary>
    ''' Holds at most 199 characters once it has passed through Update_KVERTRAG, Insert_KVERTRAG or
    ''' Update_KVERTRAG_Tops, because each of them cuts a longer text on this object.
    ''' </summary>
    Private mKVKtops As String
    Private mKVKunterzeichnet As Boolean
    Private mKVKzinssatz As Decimal
    Private mKVKzinsdatum As Date
    Private mKVKbaulos As String
    Private mKVKobjadresse As String
    Private mKVKgarantie As String
    Private mKVKgueterstand As String
    Private mKVKfreikonv As String
    Private mKVKkonto As String
    Private mKVKtopstatus As String
    Private mKVKverkaeufer As String
    ''' <summary>
    ''' After Insert or Update this holds either "*" or a single space. Neither Delete_KVERTRAG nor
    ''' Sum_KVERTRAG looks at it.
    ''' </summary>
    Private mKVKloek As String
    ''' <summary>
    ''' Read_KVERTRAG fills this from the row, and Update_KVERTRAG passes it to CheckAEDA together
    ''' with a freshly read copy. The UPDATE itself stores Now in the column, not this value.
    ''' </summary>
    Private mKVKaeda As Date
    ''' <summary>
    ''' The object's value is never written. Update and Insert both bind gWinUser for KVKaeuser.
    ''' </summary>
    Private mKVKaeuser As String
    ''' <summary>
    ''' Insert stores Now in this column whatever the object holds. Update writes the object's value
    ''' back, so an object not filled by Read_KVERTRAG sends its default date.
    ''' </summary>
    Private mKVKerda As Date
    ''' <summary>
    ''' Handled like KVKerda: Insert stores gWinUser, while Update writes the object's value back
    ''' after Replace_Az.
    ''' </summary>
    Private mKVKeruser As String
    ''' <summary>
    ''' Filled from joined PROJEKT and ADRESSE rows by Read_KVERTRAG. No statement in this class
    ''' writes them back.
    ''' </summary>
    Private m_ADsube As String
    Private m_ADsube2 As String
    Private m_ADsube3 As String
    Private m_ADsprache As String
    Private m_PJname As String
    Private m_PJkurzzeichen As String
    Private m_PJland As String
    Private m_PJbereich As String
    ''' <summary>
    ''' The fields from m_ZahlungKunde to m_Docs, and from m_TMNid to m_KVPmmxls, are never read or
    ''' written by any SQL in this class. They live only on the object.
    ''' </summary>
    Private m_ZahlungKunde As Double
    Private m_ZahlungKundeNetto As Double
    Private m_ZahlungTH As Double
    Private m_TopNetto As Double
    Private m_TopBrutto As Double
    Private m_TopsPar As String
    Private m_Tops As String
    Private m_TopsTGPar As String
    Private m_TopsTG As String
    Private m_Docs As Long
    ''' <summary>
    ''' Although they are declared inside the object-only block, these two are stored.
    ''' Update_KVERTRAG_THfelder writes KVKTHtbzahl, Insert and Update write KVKchkbefr, and
    ''' Read_KVERTRAG fills both.
    ''' </summary>
    Private mKVKTHtbzahl As String
    Private mKVKchkbefr As String
    Private m_TMNid As Long
    Private m_KVKeinbehalt As Decimal
    Private m_HBnetto As Decimal
    Private m_HBbrutto As Decimal
    Private m_BTVGp As Decimal
    Private m_LetzteRechnung As Date
    Private m_KVPmmxls As Long
    ''' <summary>
    ''' Written by Insert and Update as their 61st bound value, and read back as a Long.
    ''' </summary>
    Private mKVKpauschRG As Long
    ''' <summary>
    ''' The KVKTH fields are stored only by Update_KVERTRAG_THfelder. Insert_KVERTRAG itself writes
    ''' just KVKTHfinanzierung, always as "0".
    ''' </summary>
    Private mKVKTHaktenzahl As String
    Private mKVKTHfinanzierung As String
    Private mKVKTHdatanbot As Date
    Private mKVKTHdatentwurf As Date
    Private mKVKTHdatvertrag As Date
    Private mKVKTHdatrak As Date
    Private mKVKTHtreuhand As String
    Private mKVKTHdattreuhand As Date
    Private mKVKTHvollmacht As String
    Private mKVKTHpfandurkunde As String
    Private mKVKTHdateingrest As Date
    Private mKVKTHdateinsw As Date
    Private mKVKTHauslgv As String
    Private mKVKTHausldatantrag As Date
    Private mKVKTHausldatbewill As Date
    Private mKVKTHdatfinonline As Date
    Private mKVKTHdatgrundbantrag As Date
    Private mKVKTHdatgrundbzusage As Date
    Private mKVKTHsplitrate As String
    Private mKVKTHsonder As String
    ''' <summary>
    ''' No SQL in this class reads or writes this value; it lives only on the object.
    ''' </summary>
    Private m_FinBank As String
    ''' <summary>
    ''' Declared as Double here but as Decimal in KVKTHeigenmittelRE. Read_KVERTRAG fills both
    ''' through TypeDecimal, and Update_KVERTRAG_THfelder passes both through StrFld.
    ''' </summary>
    Private mKVKTHeigenmittel As Double
    Private mKVKTHeigenmittelRE As Decimal
    ''' <summary>
    ''' Accepts any object that has a KVKvertragsnr member and reads that member late-bound. The row
    ''' is removed outright by its number: KVKloek is not consulted and there is no KVKaeda check.
    ''' </summary>
    Public Function Delete_KVERTRAG(ByVal mKVERTRAG As Object) As Boolean
        ' From this point any runtime error goes to err_KVERTRAGDelete. That includes the
        ' late-bound access failing because the argument is Nothing or lacks a KVKvertragsnr
        ' member.
        On Error GoTo err_KVERTRAGDelete
        Dim cmd As OleDb.OleDbCommand
        Dim strSql As String
        ' The number is appended without quotes. For 1234 the text is "DELETE FROM KVERTRAG WHERE
        ' KVKvertragsnr = 1234", and a number that matches no row deletes nothing.
        strSql = "DELETE FROM KVERTRAG WHERE KVKvertragsnr = " & mKVERTRAG.KVKvertragsnr
        cmd = New OleDb.OleDbCommand(strSql, gCnn)
        ' When OleCommand reports failure, this method returns False without a message of its own.
        If OleCommand(cmd, "KVERTRAG") = False Then Return False
        Delete_KVERTRAG = True
        Exit Function
err_KVERTRAGDelete:
        ' Only errors raised inside this method reach this message box. A False from OleCommand
        ' returns earlier.
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Delete_KVERTRAG")
        Delete_KVERTRAG = False
    End Function

    ''' <summary>
    ''' The full write of one contract runs in four steps: the concurrency check, the normalisation
    ''' of KVKloek, KVKtops and the quotes, one UPDATE with 66 bound values, and then the trustee
    ''' block when gTHpgm is set.
    ''' </summary>
    Public Function Update_KVERTRAG(ByVal mKVERTRAG As KVERTRAG) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim strSql As String
        ' The New instance only serves to call Read_KVERTRAG on. The call replaces it with its
        ' result, which is Nothing when the row no longer exists.
        Dim mKVERTRAGalt As New KVERTRAG
        ' The handler is armed before the re-read. When the row is missing, reading
        ' mKVERTRAGalt.mKVKaeda on Nothing raises an error that lands at err_KVERTRAGUpdate, so
        ' the method shows a message box and returns False.
        On Error GoTo err_KVERTRAGUpdate
        '*** Check für Concurrency
        mKVERTRAGalt = mKVERTRAGalt.Read_KVERTRAG(mKVERTRAG.KVKvertragsnr)
        ' The row is read again from the database so its stored KVKaeda can be compared with the
        ' stamp the caller's object was loaded with. When CheckAEDA rejects the pair, the method
        ' returns False and writes nothing.
        If CheckAEDA(mKVERTRAGalt.mKVKaeda, mKVERTRAG.KVKaeda) = False Then Return False
        ' KVKloek is stored only as "*" or a single space. Any other value, including Nothing,
        ' becomes a space.
        If mKVERTRAG.KVKloek <> "*" Then mKVERTRAG.KVKloek = " "
        ' Texts over 200 characters are cut to their first 195 characters plus " ..." (4
        ' characters), giving 199. For example, a 250-character list is stored as 199 characters.
        ' The caller's object is shortened as well.
        If Len(mKVERTRAG.KVKtops) > 200 Then mKVERTRAG.KVKtops = Mid(mKVERTRAG.KVKtops, 1, 195) & " ..."
        ' Replace_Az runs before the SQL parameters are taken from the object, so the replaced
        ' texts are the ones that get written.
        Replace_Az(mKVERTRAG)
        ' KVKvertragsnr is also in the SET list, but it takes the same value as the WHERE clause.
        ' This method therefore can never change a contract's number.
        strSql = "UPDATE KVERTRAG" _
        & " set KVKvertragsnr = ?" _
        & ", KVKadnr = ?" _
        & ", KVKadnr2 = ?" _
        & ", KVKadnr3 = ?" _
        & ", KVKvertragsart = ?" _
        & ", KVKdatum = ?" _
        & ", KVKvorlagenr = ?" _
        & ", KVKzpname = ?" _
        & ", KVKsteuertyp = ?" _
        & ", KVKwbf = ?" _
        & ", KVKmwstproz = ?" _
        & ", KVKbesonderes = ?" _
        & ", KVKletztzahltermin = ?" _
        & ", KVKvvgfnummer = ?" _
        & ", KVKvvgfnrpos = ?" _
        & ", KVKkvgfnummer = ?" _
        & ", KVKkvgfnrpos = ?" _
        & ", KVKthbankbez = ?" _
        & ", KVKthbank = ?" _
        & ", KVKthkonto = ?" _
        & ", KVKthkontobez = ?" _
        & ", KVKthbic = ?" _
        & ", KVKthiban = ?" _
        & ", KVKprojektnr = ?" _
        & ", KVKstatus = ?" _
        & ", KVKstatusIR = ?" _
        & ", KVKunterschrift = ?" _
        & ", KVKpar40ra = ?" _
        & ", KVKgrundbuch = ?" _
        & ", KVKuebergabe = ?" _
        & ", KVKbezeichnung = ?" _
        & ", KVKbemerkungen = ?" _
        & ", KVKglvertrag = ?" _
        & ", KVKglrecht = ?" _
        & ", KVKkunde = ?" _
        & ", KVKrabatt = ?" _
        & ", KVKskonto = ?" _
        & ", KVKskontotage = ?" _
        & ", KVKzahlziel = ?" _
        & ", KVKnetto = ?" _
        & ", KVKmwst = ?" _
        & ", KVKbrutto = ?" _
        & ", KVKnettoMP = ?" _
        & ", KVKmwstMP = ?" _
        & ", KVKbruttoMP = ?" _
        & ", KVKnettoRE = ?" _
        & ", KVKmwstRE = ?" _
        & ", KVKbruttoRE = ?" _
        & ", KVKtops = ?" _
        & ", KVKunterzeichnet = " & mKVERTRAG.KVKunterzeichnet _
        & ", KVKzinssatz = ?" _
        & ", KVKzinsdatum = ?" _
        & ", KVKbaulos = ?" _
        & ", KVKobjadresse = ?" _
        & ", KVKgarantie = ?" _
        & ", KVKgueterstand = ?" _
        & ", KVKfreikonv = ?" _
        & ", KVKtopstatus = ?" _
        & ", KVKverkaeufer = ?" _
        & ", KVKkonto = ?" _
        & ", KVKchkbefr = ?" _
        & ", KVKpauschRG = ?" _
        & ", KVKloek = ?" _
        & ", KVKaeda = ?" _
        & ", KVKaeuser = ?" _
        & ", KVKerda = ?" _
        & ", KVKeruser = ?" _
        & "  WHERE KVKvertragsnr = " & mKVERTRAG.KVKvertragsnr
        ' OleDb binds each ? by position, not by name, so the AddPar calls below must follow the
        ' SET list exactly. That list puts KVKthkonto and KVKthkontobez before KVKthbic and
        ' KVKthiban, which differs from the field order above. KVKunterzeichnet has no AddPar
        ' because its value is concatenated into the SQL text. Adding a call for it would shift
        ' every later value by one column.
        cmd = New OleDb.OleDbCommand(strSql, gCnn)
        ' This is the first of 66 bound values, which AddPar names @p0. The last one, KVKeruser,
        ' becomes @p65.
        AddPar(cmd, mKVERTRAG.KVKvertragsnr)
        AddPar(cmd, mKVERTRAG.KVKadnr)
        AddPar(cmd, mKVERTRAG.KVKadnr2)
        AddPar(cmd, mKVERTRAG.KVKadnr3)
        AddPar(cmd, mKVERTRAG.KVKvertragsart)
        AddPar(cmd, mKVERTRAG.KVKdatum)
        AddPar(cmd, mKVERTRAG.KVKvorlagenr)
        AddPar(cmd, mKVERTRAG.KVKzpname)
        AddPar(cmd, mKVERTRAG.KVKsteuertyp)
        AddPar(cmd, mKVERTRAG.KVKwbf)
        ' The VAT percentage, the two rates, the interest rate and the nine amounts go through
        ' StrFld. Numbers, dates and texts are bound as they are. Insert_KVERTRAG binds the same
        ' columns the same way, so a change to one list belongs in the other.
        AddPar(cmd, StrFld(mKVERTRAG.KVKmwstproz))
        AddPar(cmd, mKVERTRAG.KVKbesonderes)
        AddPar(cmd, mKVERTRAG.KVKletztzahltermin)
        AddPar(cmd, mKVERTRAG.KVKvvgfnummer)
        AddPar(cmd, mKVERTRAG.KVKvvgfnrpos)
        AddPar(cmd, mKVERTRAG.KVKkvgfnummer)
        AddPar(cmd, mKVERTRAG.KVKkvgfnrpos)
        AddPar(cmd, mKVERTRAG.KVKthbankbez)
        AddPar(cmd, mKVERTRAG.KVKthbank)
        ' The 20th value. It fills KVKthkonto because the SET list names that column before
        ' KVKthbic.
        AddPar(cmd, mKVERTRAG.KVKthkonto)
        AddPar(cmd, mKVERTRAG.KVKthkontobez)
        AddPar(cmd, mKVERTRAG.KVKthbic)
        AddPar(cmd, mKVERTRAG.KVKthiban)
        AddPar(cmd, mKVERTRAG.KVKprojektnr)
        AddPar(cmd, mKVERTRAG.KVKstatus)
        AddPar(cmd, mKVERTRAG.KVKstatusIR)
        AddPar(cmd, mKVERTRAG.KVKunterschrift)
        AddPar(cmd, mKVERTRAG.KVKpar40ra)
        AddPar(cmd, mKVERTRAG.KVKgrundbuch)
        AddPar(cmd, mKVERTRAG.KVKuebergabe)
        AddPar(cmd, mKVERTRAG.KVKbezeichnung)
        AddPar(cmd, mKVERTRAG.KVKbemerkungen)
        AddPar(cmd, mKVERTRAG.KVKglvertrag)
        AddPar(cmd, mKVERTRAG.KVKglrecht)
        AddPar(cmd, mKVERTRAG.KVKkunde)
        AddPar(cmd, StrFld(mKVERTRAG.KVKrabatt))
        AddPar(cmd, StrFld(mKVERTRAG.KVKskonto))
        ' The day count and the payment term are Long values bound directly. They sit between the
        ' two StrFld-converted rates and the amounts.
        AddPar(cmd, mKVERTRAG.KVKskontotage)
        AddPar(cmd, mKVERTRAG.KVKzahlziel)
        AddPar(cmd, StrFld(mKVERTRAG.KVKnetto))
        AddPar(cmd, StrFld(mKVERTRAG.KVKmwst))
        AddPar(cmd, StrFld(mKVERTRAG.KVKbrutto))
        AddPar(cmd, StrFld(mKVERTRAG.KVKnettoMP))
        AddPar(cmd, StrFld(mKVERTRAG.KVKmwstMP))
        AddPar(cmd, StrFld(mKVERTRAG.KVKbruttoMP))
        AddPar(cmd, StrFld(mKVERTRAG.KVKnettoRE))
        AddPar(cmd, StrFld(mKVERTRAG.KVKmwstRE))
        AddPar(cmd, StrFld(mKVERTRAG.KVKbruttoRE))
        ' By this point KVKtops has been cut and Replace_Az has run, so the shortened and replaced
        ' texts are what the UPDATE stores.
        AddPar(cmd, mKVERTRAG.KVKtops)
        ' The 50th value. KVKunterzeichnet sits between KVKtops and KVKzinssatz in the SET list
        ' but has no placeholder, so this call fills KVKzinssatz.
        AddPar(cmd, StrFld(mKVERTRAG.KVKzinssatz))
        AddPar(cmd, mKVERTRAG.KVKzinsdatum)
        AddPar(cmd, mKVERTRAG.KVKbaulos)
        AddPar(cmd, mKVERTRAG.KVKobjadresse)
        AddPar(cmd, mKVERTRAG.KVKgarantie)
        AddPar(cmd, mKVERTRAG.KVKgueterstand)
        AddPar(cmd, mKVERTRAG.KVKfreikonv)
        AddPar(cmd, mKVERTRAG.KVKtopstatus)
        AddPar(cmd, mKVERTRAG.KVKverkaeufer)
        AddPar(cmd, mKVERTRAG.KVKkonto)
        AddPar(cmd, mKVERTRAG.KVKchkbefr)
        AddPar(cmd, mKVERTRAG.KVKpauschRG)
        ' The 62nd value. KVKloek is "*" or a single space here, because it was set before
        ' Replace_Az ran.
        AddPar(cmd, mKVERTRAG.KVKloek)
        ' KVKaeda and KVKaeuser are always replaced with the current time and Windows user.
        ' KVKerda and KVKeruser are written back unchanged from the object. The object passed in
        ' keeps its previous KVKaeda.
        AddPar(cmd, Now)
        AddPar(cmd, gWinUser)
        ' KVKerda keeps the object's value. An Update on an object built by hand, rather than
        ' loaded through Read_KVERTRAG, therefore overwrites the stored creation date with
        ' whatever the object holds.
        AddPar(cmd, mKVERTRAG.KVKerda)
        AddPar(cmd, mKVERTRAG.KVKeruser)
        ' A False from OleCommand returns here, before the trustee block. In that case none of the
        ' KVKTH columns are written either.
        If OleCommand(cmd, "KVERTRAG") = False Then Return False
        ' The trustee fields are written in a second statement, and only when gTHpgm is True. Its
        ' result is not checked, so True from this method means the main row was updated.
        If gTHpgm = True Then Update_KVERTRAG_THfelder(mKVERTRAG)
        ' Reached even when the trustee update did not succeed, because its Boolean is dropped. An
        ' error raised inside that call is shown by its own handler and never comes here.
        Update_KVERTRAG = True
        Exit Function
err_KVERTRAGUpdate:
        ' Errors raised while re-reading, normalising or executing end here. A False from
        ' CheckAEDA or from OleCommand returns earlier, without this message.
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update KVERTRAG")
        Update_KVERTRAG = False
    End Function

    ''' <summary>
    ''' Writes only the payment-date text, the two status values and the nine amount columns. It
    ''' neither checks nor changes KVKaeda, so this change does not alter the stamp that
    ''' Update_KVERTRAG compares.
    ''' </summary>
    Public Function Update_KVERTRAG_Summen(ByVal mKVERTRAG As KVERTRAG) As Boolean
        ' This method neither normalises KVKloek nor runs Replace_Az. Double quotes in
        ' KVKletztzahltermin or KVKstatus are therefore written as they are, unlike in
        ' Update_KVERTRAG.
        Dim cmd As OleDb.OleDbCommand
        Dim strSql As String
        Dim mKVERTRAGalt As New KVERTRAG
        On Error GoTo err_KVERTRAGUpdate
        ' There are twelve placeholders, bound in the order listed, and the contract number is
        ' appended to the WHERE clause as text.
        strSql = "UPDATE KVERTRAG" _
        & " set KVKletztzahltermin = ?" _
        & ", KVKstatus = ?" _
        & ", KVKstatusIR = ?" _
        & ", KVKnetto = ?" _
        & ", KVKmwst = ?" _
        & ", KVKbrutto = ?" _
        & ", KVKnettoMP = ?" _
        & ", KVKmwstMP = ?" _
        & ", KVKbruttoMP = ?" _
        & ", KVKnettoRE = ?" _
        & ", KVKmwstRE = ?" _
        & ", KVKbruttoRE = ?" _
        & "  WHERE KVKvertragsnr = " & mKVERTRAG.KVKvertragsnr
        cmd = New OleDb.OleDbCommand(strSql, gCnn)
        ' The payment-date text and the two status values go in directly, and the nine amounts go
        ' through StrFld, as in Update_KVERTRAG.
        AddPar(cmd, mKVERTRAG.KVKletztzahltermin)
        AddPar(cmd, mKVERTRAG.KVKstatus)
        AddPar(cmd, mKVERTRAG.KVKstatusIR)
        AddPar(cmd, StrFld(mKVERTRAG.KVKnetto))
        AddPar(cmd, StrFld(mKVERTRAG.KVKmwst))
        AddPar(cmd, StrFld(mKVERTRAG.KVKbrutto))
        AddPar(cmd, StrFld(mKVERTRAG.KVKnettoMP))
        AddPar(cmd, StrFld(mKVERTRAG.KVKmwstMP))
        AddPar(cmd, StrFld(mKVERTRAG.KVKbruttoMP))
        AddPar(cmd, StrFld(mKVERTRAG.KVKnettoRE))
        AddPar(cmd, StrFld(mKVERTRAG.KVKmwstRE))
        AddPar(cmd, StrFld(mKVERTRAG.KVKbruttoRE))
        ' A False from OleCommand returns here without a message. The box below appears only for
        ' raised errors.
        If OleCommand(cmd, "KVERTRAG") = False Then Return False
        Update_KVERTRAG_Summen = True
        Exit Function
err_KVERTRAGUpdate:
        ' This message box uses the same title as the one in Update_KVERTRAG, so the text alone
        ' does not show which of the two failed.
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update KVERTRAG")
        Update_KVERTRAG_Summen = False
    End Function
    ''' <summary>
    ''' The four numbers are embedded in the SQL text between gAZ marks instead of being bound as
    ''' parameters. Like the other partial updates, it leaves KVKaeda and KVKaeuser unchanged.
    ''' </summary>
    Public Function Update_KVERTRAG_GF(ByVal mKVERTRAG As KVERTRAG) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim strSql As String
        Dim mKVERTRAGalt As New KVERTRAG
        On Error GoTo err_KVERTRAGUpdate_GF
        ' Each Long is turned into text between two gAZ marks. For a KVKvvgfnummer of 17 the
        ' fragment reads "KVKvvgfnummer = " & gAZ & "17" & gAZ, and only the number in the WHERE
        ' clause stands bare.
        strSql = "UPDATE KVERTRAG" _
        & " set KVKvvgfnummer = " & gAZ & mKVERTRAG.KVKvvgfnummer & gAZ _
        & ", KVKvvgfnrpos = " & gAZ & mKVERTRAG.KVKvvgfnrpos & gAZ _
        & ", KVKkvgfnummer = " & gAZ & mKVERTRAG.KVKkvgfnummer & gAZ _
        & ", KVKkvgfnrpos = " & gAZ & mKVERTRAG.KVKkvgfnrpos & gAZ _
        & " WHERE KVKvertragsnr = " & mKVERTRAG.KVKvertragsnr
        ' No parameters are added, because every value is already part of the SQL text.
        cmd = New OleDb.OleDbCommand(strSql, gCnn)
        If OleCommand(cmd, "KVERTRAG") = False Then Return False
        Update_KVERTRAG_GF = True
        Exit Function
err_KVERTRAGUpdate_GF:
        ' Only raised errors reach this message. A False from OleCommand returns without one.
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update KVERTRAG_GF")
        Update_KVERTRAG_GF = False
    End Function
    ''' <summary>
    ''' Only KVKvorlagenr is written, embedded between gAZ marks. KVKaeda is left unchanged.
    ''' </summary>
    Public Function Update_KVERTRAG_Vorlage(ByVal mKVERTRAG As KVERTRAG) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim strSql As String
        Dim mKVERTRAGalt As New KVERTRAG
        On Error GoTo err_KVERTRAGVorlageUpdate
        ' Uses the same pattern as Update_KVERTRAG_GF for a single column. For a template number
        ' of 5 the SET part reads "KVKvorlagenr = " & gAZ & "5" & gAZ.
        strSql = "UPDATE KVERTRAG" _
        & " set KVKvorlagenr = " & gAZ & mKVERTRAG.KVKvorlagenr & gAZ _
        & " WHERE KVKvertragsnr = " & mKVERTRAG.KVKvertragsnr
        cmd = New OleDb.OleDbCommand(strSql, gCnn)
        If OleCommand(cmd, "KVERTRAG") = False Then Return False
        Update_KVERTRAG_Vorlage = True
        Exit Function
err_KVERTRAGVorlageUpdate:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update KVERTRAG_Vorlage")
        Update_KVERTRAG_Vorlage = False
    End Function
    ''' <summary>
    ''' Applies the same 200-character cut as Update_KVERTRAG, but without Replace_Az, so double
    ''' quotes in KVKtops or KVKbaulos are written as they are.
    ''' </summary>
    Public Function Update_KVERTRAG_Tops(ByVal mKVERTRAG As KVERTRAG) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim strSql As String
        Dim mKVERTRAGalt As New KVERTRAG
        On Error GoTo err_KVERTRAGTopsUpdate
        ' A 201-character list becomes 195 characters plus " ...", which is 199 in all. A text of
        ' 200 characters or fewer is left as it is. The caller's object is shortened as well.
        If Len(mKVERTRAG.KVKtops) > 200 Then mKVERTRAG.KVKtops = Mid(mKVERTRAG.KVKtops, 1, 195) & " ..."
        ' KVKtops fills the first placeholder and KVKbaulos the second, in the same order as the
        ' AddPar calls below.
        strSql = "UPDATE KVERTRAG" _
        & " set KVKtops = ?" _
        & ", KVKbaulos = ?" _
        & " WHERE KVKvertragsnr = " & mKVERTRAG.KVKvertragsnr
        cmd = New OleDb.OleDbCommand(strSql, gCnn)
        AddPar(cmd, mKVERTRAG.KVKtops)
        AddPar(cmd, mKVERTRAG.KVKbaulos)
        If OleCommand(cmd, "KVERTRAG") = False Then Return False
        Update_KVERTRAG_Tops = True
        Exit Function
err_KVERTRAGTopsUpdate:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update KVERTRAG_Tops")
        Update_KVERTRAG_Tops = False
    End Function
    ''' <summary>
    ''' Only KVKtopstatus is written. There is no KVKaeda check or update.
    ''' </summary>
    Public Function Update_KVERTRAG_GU_Topstatus(ByVal mKVERTRAG As KVERTRAG) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim strSql As String
        Dim mKVERTRAGalt As New KVERTRAG
        On Error GoTo err_KVERTRAGGUTopStatusUpdate
        ' There is one placeholder, for KVKtopstatus, and the contract number goes into the text.
        strSql = "UPDATE KVERTRAG" _
        & " set KVKtopstatus = ?" _
        & "  WHERE KVKvertragsnr = " & mKVERTRAG.KVKvertragsnr

        cmd = New OleDb.OleDbCommand(strSql, gCnn)
        ' The status text is bound as it is, without Replace_Az, and AddPar turns Nothing into an
        ' empty string.
        AddPar(cmd, mKVERTRAG.KVKtopstatus)
        If OleCommand(cmd, "KVERTRAG") = False Then Return False

        Update_KVERTRAG_GU_Topstatus = True
        Exit Function
err_KVERTRAGGUTopStatusUpdate:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Update KVERTRAG_GU_TOPstatus")
        Update_KVERTRAG_GU_Topstatus = False
    End Function
    ''' <summary>
    ''' Writes the trustee block in its own statement. Insert_KVERTRAG and Update_KVERTRAG call it
    ''' after their main statement when gTHpgm is True. Called directly, it applies no quote
    ''' replacement and no KVKaeda check, and it does not update KVKaeda or KVKaeuser.
    ''' </summary>
    Public Function Update_KVERTRAG_THfelder(ByVal mKVERTRAG As KVERTRAG) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim strSql As String
        Dim mKVERTRAGalt As New KVERTRAG
        On Error GoTo err_KVERTRAGUpdateTH
        ' There are 23 placeholders. None of these columns appears in the main UPDATE. Only
        ' KVKTHfinanzierung also appears in the INSERT, where it is written as a literal.
        strSql = "UPDATE KVERTRAG" _
        & " set KVKTHaktenzahl = ?" _
        & ", KVKTHfinanzierung = ?" _
        & ", KVKTHeigenmittel = ?" _
        & ", KVKTHeigenmittelRE = ?" _
        & ", KVKTHdatanbot = ?" _
        & ", KVKTHdatentwurf = ?" _
        & ", KVKTHdatvertrag = ?" _
        & ", KVKTHdatRAK = ?" _
        & ", KVKTHtreuhand = ?" _
        & ", KVKTHdattreuhand = ?" _
        & ", KVKTHvollmacht = ?" _
        & ", KVKTHpfandurkunde = ?" _
        & ", KVKTHdateingrest = ?" _
        & ", KVKTHdateinsw = ?" _
        & ", KVKTHauslgv = ?" _
        & ", KVKTHausldatantrag = ?" _
        & ", KVKTHausldatbewill = ?" _
        & ", KVKTHdatfinonline = ?" _
        & ", KVKTHdatgrundbantrag = ?" _
        & ", KVKTHdatgrundbzusage = ?" _
        & ", KVKTHsplitrate = ?" _
        & ", KVKTHsonder = ?" _
        & ", KVKTHtbzahl = ?" _
        & "  WHERE KVKvertragsnr = " & mKVERTRAG.KVKvertragsnr
        ' The AddPar order must match the SET list above, ending with KVKTHtbzahl. The column is
        ' named KVKTHdatRAK in the SQL and KVKTHdatrak in the property.
        cmd = New OleDb.OleDbCommand(strSql, gCnn)
        ' When this method runs right after Insert or Update, Replace_Az has already handled
        ' KVKTHaktenzahl, KVKTHpfandurkunde, KVKTHsonder and KVKTHtbzahl. The other KVKTH texts
        ' are bound exactly as set.
        AddPar(cmd, mKVERTRAG.KVKTHaktenzahl)
        ' After Insert_KVERTRAG this is "0", assigned just before the call.
        AddPar(cmd, mKVERTRAG.KVKTHfinanzierung)
        ' A Double property passed through StrFld. The next value is the Decimal
        ' KVKTHeigenmittelRE, which passes through StrFld as well.
        AddPar(cmd, StrFld(mKVERTRAG.KVKTHeigenmittel))
        AddPar(cmd, StrFld(mKVERTRAG.KVKTHeigenmittelRE))
        AddPar(cmd, mKVERTRAG.KVKTHdatanbot)
        AddPar(cmd, mKVERTRAG.KVKTHdatentwurf)
        AddPar(cmd, mKVERTRAG.KVKTHdatvertrag)
        ' The property KVKTHdatrak fills the placeholder for the column named KVKTHdatRAK in the
        ' SET list.
        AddPar(cmd, mKVERTRAG.KVKTHdatrak)
        AddPar(cmd, mKVERTRAG.KVKTHtreuhand)
        AddPar(cmd, mKVERTRAG.KVKTHdattreuhand)
        AddPar(cmd, mKVERTRAG.KVKTHvollmacht)
        AddPar(cmd, mKVERTRAG.KVKTHpfandurkunde)
        AddPar(cmd, mKVERTRAG.KVKTHdateingrest)
        AddPar(cmd, mKVERTRAG.KVKTHdateinsw)
        AddPar(cmd, mKVERTRAG.KVKTHauslgv)
        AddPar(cmd, mKVERTRAG.KVKTHausldatantrag)
        AddPar(cmd, mKVERTRAG.KVKTHausldatbewill)
        AddPar(cmd, mKVERTRAG.KVKTHdatfinonline)
        AddPar(cmd, mKVERTRAG.KVKTHdatgrundbantrag)
        AddPar(cmd, mKVERTRAG.KVKTHdatgrundbzusage)
        AddPar(cmd, mKVERTRAG.KVKTHsplitrate)
        AddPar(cmd, mKVERTRAG.KVKTHsonder)
        ' The 23rd and last value, which matches KVKTHtbzahl at the end of the SET list.
        AddPar(cmd, mKVERTRAG.KVKTHtbzahl)
        ' A False from OleCommand returns silently. Callers inside this class ignore the result
        ' either way.
        If OleCommand(cmd, "KVERTRAG") = False Then Return False
        Update_KVERTRAG_THfelder = True
        Exit Function
err_KVERTRAGUpdateTH:
        ' This title is also close to the one Update_KVERTRAG uses, so a message from the trustee
        ' write looks much like one from the main update.
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler In Update KVERTRAG")
        Update_KVERTRAG_THfelder = False
    End Function
    ''' <summary>
    ''' Writes a new row from an object filled by the caller: it normalises, runs one INSERT with 66
    ''' bound values and two literals, and then writes the trustee block when gTHpgm is set.
    ''' </summary>
    Public Function Insert_KVERTRAG(ByVal mKVERTRAG As KVERTRAG) As Boolean
        Dim cmd As OleDb.OleDbCommand
        Dim strSql As String = ""
        ' From here on every raised error, including a duplicate contract number, goes to
        ' err_KVERTRAGInsert.
        On Error GoTo err_KVERTRAGInsert
        ' Same normalisation of KVKloek and the same KVKtops cut as in Update_KVERTRAG, applied to
        ' the caller's object.
        If mKVERTRAG.KVKloek <> "*" Then mKVERTRAG.KVKloek = " "
        ' For example, a 250-character text becomes 199 characters, and the caller's object keeps
        ' the shortened text.
        If Len(mKVERTRAG.KVKtops) > 200 Then mKVERTRAG.KVKtops = Mid(mKVERTRAG.KVKtops, 1, 195) & " ..."
        ' Runs after the cut and before binding, so the replaced texts are what the INSERT writes.
        Replace_Az(mKVERTRAG)
        ' The VALUES list has 66 placeholders for 68 columns. Column 50 (KVKunterzeichnet) and
        ' column 63 (KVKTHfinanzierung) are written as literals in the SQL text, so the 66 AddPar
        ' calls below skip them. Adding or moving a column means adjusting the column list, the
        ' placeholder groups of 10, 10, 10, 10, 9, 12 and 5, and the AddPar sequence together.
        strSql = "INSERT INTO KVERTRAG (KVKvertragsnr, KVKadnr, KVKadnr2, KVKadnr3, KVKvertragsart, KVKdatum, KVKvorlagenr, KVKzpname, KVKsteuertyp, KVKwbf, KVKmwstproz, KVKbesonderes, KVKletztzahltermin, KVKvvgfnummer, KVKvvgfnrpos, KVKkvgfnummer, KVKkvgfnrpos, KVKthbankbez, KVKthbank, KVKthkonto, KVKthkontobez, KVKthbic, KVKthiban, KVKprojektnr, KVKstatus, KVKstatusIR, KVKunterschrift, KVKpar40ra, KVKgrundbuch, KVKuebergabe, KVKbezeichnung, KVKbemerkungen, KVKglvertrag, KVKglrecht, KVKkunde, KVKrabatt, KVKskonto, KVKskontotage, KVKzahlziel, KVKnetto, KVKmwst, KVKbrutto, KVKnettoMP, KVKmwstMP, KVKbruttoMP, KVKnettoRE, KVKmwstRE, KVKbruttoRE, KVKtops, KVKunterzeichnet, KVKzinssatz, KVKzinsdatum, KVKbaulos, KVKobjadresse, KVKgarantie, KVKgueterstand, KVKfreikonv, KVKtopstatus, KVKverkaeufer, KVKkonto, KVKchkbefr, KVKpauschRG, KVKTHfinanzierung, KVKloek, KVKaeda, KVKaeuser, KVKerda, KVKeruser) " _
          & "VALUES (" _
          & "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " _
          & "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " _
          & "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " _
          & "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " _
          & "?, ?, ?, ?, ?, ?, ?, ?, ?, " _
          & mKVERTRAG.KVKunterzeichnet & ", " _
          & "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " _
          & gAZ & "0" & gAZ & ", " _
          & "?, ?, ?, ?, ?)"
        ' The parameters below follow the column order and skip the two columns written as
        ' literals.
        cmd = New OleDb.OleDbCommand(strSql, gCnn)
        ' Unlike the UPDATE statements, the contract number here is a bound value rather than text
        ' in the SQL.
        AddPar(cmd, mKVERTRAG.KVKvertragsnr)
        AddPar(cmd, mKVERTRAG.KVKadnr)
        AddPar(cmd, mKVERTRAG.KVKadnr2)
        AddPar(cmd, mKVERTRAG.KVKadnr3)
        AddPar(cmd, mKVERTRAG.KVKvertragsart)
        AddPar(cmd, mKVERTRAG.KVKdatum)
        AddPar(cmd, mKVERTRAG.KVKvorlagenr)
        AddPar(cmd, mKVERTRAG.KVKzpname)
        AddPar(cmd, mKVERTRAG.KVKsteuertyp)
        AddPar(cmd, mKVERTRAG.KVKwbf)
        ' The same StrFld rule applies as in Update_KVERTRAG: the percentage, the rates and the
        ' amounts are converted, and all other values are bound as they are.
        AddPar(cmd, StrFld(mKVERTRAG.KVKmwstproz))
        AddPar(cmd, mKVERTRAG.KVKbesonderes)
        AddPar(cmd, mKVERTRAG.KVKletztzahltermin)
        AddPar(cmd, mKVERTRAG.KVKvvgfnummer)
        AddPar(cmd, mKVERTRAG.KVKvvgfnrpos)
        AddPar(cmd, mKVERTRAG.KVKkvgfnummer)
        AddPar(cmd, mKVERTRAG.KVKkvgfnrpos)
        AddPar(cmd, mKVERTRAG.KVKthbankbez)
        AddPar(cmd, mKVERTRAG.KVKthbank)
        AddPar(cmd, mKVERTRAG.KVKthkonto)
        AddPar(cmd, mKVERTRAG.KVKthkontobez)
        AddPar(cmd, mKVERTRAG.KVKthbic)
        AddPar(cmd, mKVERTRAG.KVKthiban)
        AddPar(cmd, mKVERTRAG.KVKprojektnr)
        AddPar(cmd, mKVERTRAG.KVKstatus)
        AddPar(cmd, mKVERTRAG.KVKstatusIR)
        AddPar(cmd, mKVERTRAG.KVKunterschrift)
        AddPar(cmd, mKVERTRAG.KVKpar40ra)
        AddPar(cmd, mKVERTRAG.KVKgrundbuch)
        AddPar(cmd, mKVERTRAG.KVKuebergabe)
        AddPar(cmd, mKVERTRAG.KVKbezeichnung)
        AddPar(cmd, mKVERTRAG.KVKbemerkungen)
        AddPar(cmd, mKVERTRAG.KVKglvertrag)
        AddPar(cmd, mKVERTRAG.KVKglrecht)
        AddPar(cmd, mKVERTRAG.KVKkunde)
        AddPar(cmd, StrFld(mKVERTRAG.KVKrabatt))
        AddPar(cmd, StrFld(mKVERTRAG.KVKskonto))
        AddPar(cmd, mKVERTRAG.KVKskontotage)
        AddPar(cmd, mKVERTRAG.KVKzahlziel)
        AddPar(cmd, StrFld(mKVERTRAG.KVKnetto))
        AddPar(cmd, StrFld(mKVERTRAG.KVKmwst))
        AddPar(cmd, StrFld(mKVERTRAG.KVKbrutto))
        AddPar(cmd, StrFld(mKVERTRAG.KVKnettoMP))
        AddPar(cmd, StrFld(mKVERTRAG.KVKmwstMP))
        AddPar(cmd, StrFld(mKVERTRAG.KVKbruttoMP))
        AddPar(cmd, StrFld(mKVERTRAG.KVKnettoRE))
        AddPar(cmd, StrFld(mKVERTRAG.KVKmwstRE))
        AddPar(cmd, StrFld(mKVERTRAG.KVKbruttoRE))
        ' The 49th value. It is the last one before the literal KVKunterzeichnet in the VALUES
        ' list.
        AddPar(cmd, mKVERTRAG.KVKtops)
        ' The 50th value, which fills column 51, KVKzinssatz.
        AddPar(cmd, StrFld(mKVERTRAG.KVKzinssatz))
        AddPar(cmd, mKVERTRAG.KVKzinsdatum)
        AddPar(cmd, mKVERTRAG.KVKbaulos)
        AddPar(cmd, mKVERTRAG.KVKobjadresse)
        AddPar(cmd, mKVERTRAG.KVKgarantie)
        AddPar(cmd, mKVERTRAG.KVKgueterstand)
        AddPar(cmd, mKVERTRAG.KVKfreikonv)
        AddPar(cmd, mKVERTRAG.KVKtopstatus)
        AddPar(cmd, mKVERTRAG.KVKverkaeufer)
        AddPar(cmd, mKVERTRAG.KVKkonto)
        AddPar(cmd, mKVERTRAG.KVKchkbefr)
        ' The 61st value, KVKpauschRG, in column 62. Column 63 holds the literal for
        ' KVKTHfinanzierung, so the next call fills KVKloek.
        AddPar(cmd, mKVERTRAG.KVKpauschRG)
        ' The 62nd value, which goes to KVKloek in column 64.
        AddPar(cmd, mKVERTRAG.KVKloek)
        ' Insert sets both the created and the changed stamps to Now and gWinUser, ignoring
        ' KVKerda and KVKeruser on the object. The two Now calls are evaluated separately and can
        ' differ slightly.
        AddPar(cmd, Now)
        AddPar(cmd, gWinUser)
        AddPar(cmd, Now)
        AddPar(cmd, gWinUser)
        ' When OleCommand reports failure, the method returns here, before the block below touches
        ' the caller's object or writes any KVKTH values.
        If OleCommand(cmd, "KVERTRAG") = False Then Return False
        ' After a new row is inserted, the financing code and both own-funds amounts are set to
        ' "0" and 0 on the caller's object, and then the trustee block is written. Values the
        ' caller put in these three are discarded, while the other trustee fields are written as
        ' given. The result of that second write is not checked.
        If gTHpgm = True Then
            ' Overwrites the caller's value. When gTHpgm is False the object keeps what the caller
            ' set, while the row holds "0" from the literal in either case.
            mKVERTRAG.KVKTHfinanzierung = "0"
            mKVERTRAG.KVKTHeigenmittel = 0
            mKVERTRAG.KVKTHeigenmittelRE = 0 '20.08.2018
            ' Errors inside this call are handled by Update_KVERTRAG_THfelder itself and never
            ' reach err_KVERTRAGInsert, so Insert still returns True.
            Update_KVERTRAG_THfelder(mKVERTRAG)
        End If
        Insert_KVERTRAG = True
        Exit Function
err_KVERTRAGInsert:
        ' DupKeyError decides from Err.Description alone. KVKvertragsnr comes from the caller, so
        ' an existing number ends here instead of being replaced.
        If DupKeyError(Err.Description) Then
            MsgBox("Satz mit diesem Schlüssel ist bereits vorhanden", vbCritical, "Fehler In Insert KVERTRAG")
        Else
            MsgBox("Fehler: " & Err.Number & " - " & Err.Description, vbCritical, "Fehler in Insert KVERTRAG")
        End If
        ' Both message branches end with False. The row was not written by this call.
        Insert_KVERTRAG = False
        Exit Function
    End Function

    ''' <summary>
    ''' Returns a filled object, or Nothing when no row matches or after an error has been shown.
    ''' The project and address values it adds come from joined tables and are never written back by
    ''' this class.
    ''' </summary>
    Public Function Read_KVERTRAG(ByVal nKVKvertragsnr As Long) As KVERTRAG
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim strSql As String
        ' Starts as an empty instance. It is either filled from the row or replaced by Nothing.
        Dim mKVERTRAG As New KVERTRAG
        ' dr is still Nothing when an error occurs before ExecuteReader returns, and the handler
        ' checks for that before closing it.
        On Error GoTo err_KVERTRAGRead
        ' Access needs each additional JOIN wrapped in its own pair of parentheses. The LEFT JOINs
        ' keep the contract when its project or any of the three addresses is missing; those
        ' columns then arrive as DBNull and pass through CheckDBNull. ADRESSE is joined three
        ' times, so its ADsube columns are aliased AD1sube to AD3sube. ADsprache comes from the
        ' first address only.
        strSql = "SELECT KVERTRAG.*," _
        & " PROJEKT.PJname, PROJEKT.PJkurzzeichen, PROJEKT.PJland, PROJEKT.PJbereich," _
        & " ADRESSE.ADsube as AD1sube, ADRESSE.ADsprache as ADsprache," _
        & " ADRESSE2.ADsube as AD2sube, ADRESSE3.ADsube as AD3sube" _
        & " FROM ((((KVERTRAG LEFT JOIN PROJEKT on KVERTRAG.KVKprojektnr = PROJEKT.PJprojektnr)" _
        & " LEFT JOIN ADRESSE ON KVERTRAG.KVKadnr = ADRESSE.ADadnr)" _
        & " LEFT JOIN ADRESSE as ADRESSE2 ON KVERTRAG.KVKadnr2 = ADRESSE2.ADadnr)" _
        & " LEFT JOIN ADRESSE as ADRESSE3 ON KVERTRAG.KVKadnr3 = ADRESSE3.ADadnr)" _
        & " WHERE KVKvertragsnr = " & nKVKvertragsnr
        ' The reader runs on the shared gCnn, which stays busy with it while it is open. Both exit
        ' paths close it for that reason.
        cmd = New OleDb.OleDbCommand(strSql, gCnn)
        dr = cmd.ExecuteReader()
        ' Only the first matching row is used.
        dr.Read()
        ' HasRows is True when the query returned any row, so with a match the values below come
        ' from the row Read has just moved to.
        If dr.HasRows Then
            ' Each column passes through CheckDBNull with its target type from enumObjectType
            ' before it is assigned to the property.
            mKVERTRAG.KVKvertragsnr = CheckDBNull(dr.Item("KVKvertragsnr"), enumObjectType.TypeLong)
            mKVERTRAG.KVKadnr = CheckDBNull(dr.Item("KVKadnr"), enumObjectType.TypeLong)
            mKVERTRAG.KVKadnr2 = CheckDBNull(dr.Item("KVKadnr2"), enumObjectType.TypeLong)
            mKVERTRAG.KVKadnr3 = CheckDBNull(dr.Item("KVKadnr3"), enumObjectType.TypeLong)
            mKVERTRAG.KVKvertragsart = CheckDBNull(dr.Item("KVKvertragsart"), enumObjectType.TypeString)
            mKVERTRAG.KVKdatum = CheckDBNull(dr.Item("KVKdatum"), enumObjectType.TypeDate)
            mKVERTRAG.KVKvorlagenr = CheckDBNull(dr.Item("KVKvorlagenr"), enumObjectType.TypeLong)
            mKVERTRAG.KVKzpname = CheckDBNull(dr.Item("KVKzpname"), enumObjectType.TypeString)
            mKVERTRAG.KVKsteuertyp = CheckDBNull(dr.Item("KVKsteuertyp"), enumObjectType.TypeString)
            mKVERTRAG.KVKwbf = CheckDBNull(dr.Item("KVKwbf"), enumObjectType.TypeString)
            ' TypeDecimal is used for the VAT percentage and for every amount. For the
            ' Double-backed amounts, the Decimal property converts the value again on assignment.
            mKVERTRAG.KVKmwstproz = CheckDBNull(dr.Item("KVKmwstproz"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKbesonderes = CheckDBNull(dr.Item("KVKbesonderes"), enumObjectType.TypeString)
            mKVERTRAG.KVKletztzahltermin = CheckDBNull(dr.Item("KVKletztzahltermin"), enumObjectType.TypeString)
            mKVERTRAG.KVKvvgfnummer = CheckDBNull(dr.Item("KVKvvgfnummer"), enumObjectType.TypeLong)
            mKVERTRAG.KVKvvgfnrpos = CheckDBNull(dr.Item("KVKvvgfnrpos"), enumObjectType.TypeLong)
            mKVERTRAG.KVKkvgfnummer = CheckDBNull(dr.Item("KVKkvgfnummer"), enumObjectType.TypeLong)
            mKVERTRAG.KVKkvgfnrpos = CheckDBNull(dr.Item("KVKkvgfnrpos"), enumObjectType.TypeLong)
            mKVERTRAG.KVKthbankbez = CheckDBNull(dr.Item("KVKthbankbez"), enumObjectType.TypeString)
            mKVERTRAG.KVKthbank = CheckDBNull(dr.Item("KVKthbank"), enumObjectType.TypeString)
            ' The order here differs from the SQL column order, which has no effect because every
            ' value is looked up by column name.
            mKVERTRAG.KVKthbic = CheckDBNull(dr.Item("KVKthbic"), enumObjectType.TypeString)
            mKVERTRAG.KVKthiban = CheckDBNull(dr.Item("KVKthiban"), enumObjectType.TypeString)
            mKVERTRAG.KVKthkonto = CheckDBNull(dr.Item("KVKthkonto"), enumObjectType.TypeString)
            mKVERTRAG.KVKthkontobez = CheckDBNull(dr.Item("KVKthkontobez"), enumObjectType.TypeString)
            mKVERTRAG.KVKprojektnr = CheckDBNull(dr.Item("KVKprojektnr"), enumObjectType.TypeLong)
            mKVERTRAG.KVKstatus = CheckDBNull(dr.Item("KVKstatus"), enumObjectType.TypeString)
            mKVERTRAG.KVKstatusIR = CheckDBNull(dr.Item("KVKstatusIR"), enumObjectType.TypeLong)
            mKVERTRAG.KVKloek = CheckDBNull(dr.Item("KVKloek"), enumObjectType.TypeString)
            mKVERTRAG.KVKunterschrift = CheckDBNull(dr.Item("KVKunterschrift"), enumObjectType.TypeDate)
            mKVERTRAG.KVKpar40ra = CheckDBNull(dr.Item("KVKpar40ra"), enumObjectType.TypeDate)
            mKVERTRAG.KVKgrundbuch = CheckDBNull(dr.Item("KVKgrundbuch"), enumObjectType.TypeDate)
            mKVERTRAG.KVKuebergabe = CheckDBNull(dr.Item("KVKuebergabe"), enumObjectType.TypeDate)
            mKVERTRAG.KVKbezeichnung = CheckDBNull(dr.Item("KVKbezeichnung"), enumObjectType.TypeString)
            mKVERTRAG.KVKbemerkungen = CheckDBNull(dr.Item("KVKbemerkungen"), enumObjectType.TypeString)
            mKVERTRAG.KVKglvertrag = CheckDBNull(dr.Item("KVKglvertrag"), enumObjectType.TypeString)
            mKVERTRAG.KVKglrecht = CheckDBNull(dr.Item("KVKglrecht"), enumObjectType.TypeString)
            mKVERTRAG.KVKkunde = CheckDBNull(dr.Item("KVKkunde"), enumObjectType.TypeString)
            mKVERTRAG.KVKrabatt = CheckDBNull(dr.Item("KVKrabatt"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKskonto = CheckDBNull(dr.Item("KVKskonto"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKskontotage = CheckDBNull(dr.Item("KVKskontotage"), enumObjectType.TypeLong)
            mKVERTRAG.KVKzahlziel = CheckDBNull(dr.Item("KVKzahlziel"), enumObjectType.TypeLong)
            ' Assigned through the Decimal property, so the value ends up stored as Double in
            ' mKVKnetto.
            mKVERTRAG.KVKnetto = CheckDBNull(dr.Item("KVKnetto"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKmwst = CheckDBNull(dr.Item("KVKmwst"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKbrutto = CheckDBNull(dr.Item("KVKbrutto"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKnettoMP = CheckDBNull(dr.Item("KVKnettoMP"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKmwstMP = CheckDBNull(dr.Item("KVKmwstMP"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKbruttoMP = CheckDBNull(dr.Item("KVKbruttoMP"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKnettoRE = CheckDBNull(dr.Item("KVKnettoRE"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKmwstRE = CheckDBNull(dr.Item("KVKmwstRE"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKbruttoRE = CheckDBNull(dr.Item("KVKbruttoRE"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKtops = CheckDBNull(dr.Item("KVKtops"), enumObjectType.TypeString)
            ' Read as an integer into the Integer property, which turns any non-zero value into
            ' True.
            mKVERTRAG.KVKunterzeichnet = CheckDBNull(dr.Item("KVKunterzeichnet"), enumObjectType.TypeInt)
            mKVERTRAG.KVKzinssatz = CheckDBNull(dr.Item("KVKzinssatz"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKzinsdatum = CheckDBNull(dr.Item("KVKzinsdatum"), enumObjectType.TypeDate)
            mKVERTRAG.KVKbaulos = CheckDBNull(dr.Item("KVKbaulos"), enumObjectType.TypeString)
            mKVERTRAG.KVKobjadresse = CheckDBNull(dr.Item("KVKobjadresse"), enumObjectType.TypeString)
            mKVERTRAG.KVKgarantie = CheckDBNull(dr.Item("KVKgarantie"), enumObjectType.TypeString)
            mKVERTRAG.KVKgueterstand = CheckDBNull(dr.Item("KVKgueterstand"), enumObjectType.TypeString)
            mKVERTRAG.KVKfreikonv = CheckDBNull(dr.Item("KVKfreikonv"), enumObjectType.TypeString)
            mKVERTRAG.KVKkonto = CheckDBNull(dr.Item("KVKkonto"), enumObjectType.TypeString)
            mKVERTRAG.KVKchkbefr = CheckDBNull(dr.Item("KVKchkbefr"), enumObjectType.TypeString)
            mKVERTRAG.KVKpauschRG = CheckDBNull(dr.Item("KVKpauschRG"), enumObjectType.TypeLong)
            mKVERTRAG.KVKtopstatus = CheckDBNull(dr.Item("KVKtopstatus"), enumObjectType.TypeString)
            mKVERTRAG.KVKverkaeufer = CheckDBNull(dr.Item("KVKverkaeufer"), enumObjectType.TypeString)
            mKVERTRAG.KVKloek = CheckDBNull(dr.Item("KVKloek"), enumObjectType.TypeString)
            ' Update_KVERTRAG later passes this stamp to CheckAEDA next to the stamp it reads
            ' itself. An object meant for Update should therefore come from this method.
            mKVERTRAG.KVKaeda = CheckDBNull(dr.Item("KVKaeda"), enumObjectType.TypeDate)
            mKVERTRAG.KVKaeuser = CheckDBNull(dr.Item("KVKaeuser"), enumObjectType.TypeString)
            mKVERTRAG.KVKerda = CheckDBNull(dr.Item("KVKerda"), enumObjectType.TypeDate)
            mKVERTRAG.KVKeruser = CheckDBNull(dr.Item("KVKeruser"), enumObjectType.TypeString)
            mKVERTRAG.KVKzahlziel = CheckDBNull(dr.Item("KVKzahlziel"), enumObjectType.TypeLong)
            ' The underscore properties take the joined PROJEKT columns. When no project matches,
            ' these values come from the NULL columns of the LEFT JOIN.
            mKVERTRAG._PJname = CheckDBNull(dr.Item("PJname"), enumObjectType.TypeString)
            mKVERTRAG._PJkurzzeichen = CheckDBNull(dr.Item("PJkurzzeichen"), enumObjectType.TypeString)
            mKVERTRAG._PJland = CheckDBNull(dr.Item("PJland"), enumObjectType.TypeString)
            mKVERTRAG._PJbereich = CheckDBNull(dr.Item("PJbereich"), enumObjectType.TypeString)
            ' AD1sube pairs with KVKadnr, AD2sube with KVKadnr2 and AD3sube with KVKadnr3, through
            ' the three aliased ADRESSE joins.
            mKVERTRAG._ADsube = CheckDBNull(dr.Item("AD1sube"), enumObjectType.TypeString)
            mKVERTRAG._ADsube2 = CheckDBNull(dr.Item("AD2sube"), enumObjectType.TypeString)
            mKVERTRAG._ADsube3 = CheckDBNull(dr.Item("AD3sube"), enumObjectType.TypeString)
            mKVERTRAG._ADsprache = CheckDBNull(dr.Item("ADsprache"), enumObjectType.TypeString)
            ' The trustee columns are read whatever gTHpgm is. If the table lacks one of them,
            ' dr.Item raises an error and the whole read returns Nothing.
            mKVERTRAG.KVKTHaktenzahl = CheckDBNull(dr.Item("KVKTHaktenzahl"), enumObjectType.TypeString)
            mKVERTRAG.KVKTHfinanzierung = CheckDBNull(dr.Item("KVKTHfinanzierung"), enumObjectType.TypeString)
            mKVERTRAG.KVKTHeigenmittel = CheckDBNull(dr.Item("KVKTHeigenmittel"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKTHeigenmittelRE = CheckDBNull(dr.Item("KVKTHeigenmittelRE"), enumObjectType.TypeDecimal)
            mKVERTRAG.KVKTHdatanbot = CheckDBNull(dr.Item("KVKTHdatanbot"), enumObjectType.TypeDate)
            mKVERTRAG.KVKTHdatentwurf = CheckDBNull(dr.Item("KVKTHdatentwurf"), enumObjectType.TypeDate)
            mKVERTRAG.KVKTHdatvertrag = CheckDBNull(dr.Item("KVKTHdatvertrag"), enumObjectType.TypeDate)
            ' The property name is KVKTHdatrak, while the column read is KVKTHdatRAK.
            mKVERTRAG.KVKTHdatrak = CheckDBNull(dr.Item("KVKTHdatRAK"), enumObjectType.TypeDate)
            mKVERTRAG.KVKTHtreuhand = CheckDBNull(dr.Item("KVKTHtreuhand"), enumObjectType.TypeString)
            mKVERTRAG.KVKTHdattreuhand = CheckDBNull(dr.Item("KVKTHdattreuhand"), enumObjectType.TypeDate)
            mKVERTRAG.KVKTHvollmacht = CheckDBNull(dr.Item("KVKTHvollmacht"), enumObjectType.TypeString)
            mKVERTRAG.KVKTHpfandurkunde = CheckDBNull(dr.Item("KVKTHpfandurkunde"), enumObjectType.TypeString)
            mKVERTRAG.KVKTHdateingrest = CheckDBNull(dr.Item("KVKTHdateingrest"), enumObjectType.TypeDate)
            mKVERTRAG.KVKTHdateinsw = CheckDBNull(dr.Item("KVKTHdateinsw"), enumObjectType.TypeDate)
            mKVERTRAG.KVKTHauslgv = CheckDBNull(dr.Item("KVKTHauslgv"), enumObjectType.TypeString)
            mKVERTRAG.KVKTHausldatantrag = CheckDBNull(dr.Item("KVKTHausldatantrag"), enumObjectType.TypeDate)
            mKVERTRAG.KVKTHausldatbewill = CheckDBNull(dr.Item("KVKTHausldatbewill"), enumObjectType.TypeDate)
            mKVERTRAG.KVKTHdatfinonline = CheckDBNull(dr.Item("KVKTHdatfinonline"), enumObjectType.TypeDate)
            mKVERTRAG.KVKTHdatgrundbantrag = CheckDBNull(dr.Item("KVKTHdatgrundbantrag"), enumObjectType.TypeDate)
            mKVERTRAG.KVKTHdatgrundbzusage = CheckDBNull(dr.Item("KVKTHdatgrundbzusage"), enumObjectType.TypeDate)
            mKVERTRAG.KVKTHsplitrate = CheckDBNull(dr.Item("KVKTHsplitrate"), enumObjectType.TypeString)
            mKVERTRAG.KVKTHsonder = CheckDBNull(dr.Item("KVKTHsonder"), enumObjectType.TypeString)
            mKVERTRAG.KVKTHtbzahl = CheckDBNull(dr.Item("KVKTHtbzahl"), enumObjectType.TypeString)
        Else
            ' A contract number with no row gives Nothing, and no message is shown.
            mKVERTRAG = Nothing
        End If
        ' The reader is closed on both the found and the not-found path before the method returns.
        dr.Close()
        Read_KVERTRAG = mKVERTRAG
        Exit Function
err_KVERTRAGRead:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Read_KVERTRAG")
        ' Closes the reader only when ExecuteReader got far enough to assign it.
        If dr IsNot Nothing Then dr.Close()
        Read_KVERTRAG = Nothing
    End Function
    ''' <summary>
    ''' Replaces every double quote with a single quote in the text fields listed here. The object
    ''' is passed as a reference, so the caller's instance is changed too and the return value is
    ''' not needed. Fields not listed, such as KVKwbf, KVKbaulos, KVKgarantie, KVKTHvollmacht or
    ''' KVKTHsplitrate, keep their double quotes.
    ''' </summary>
    Private Function Replace_Az(ByVal mKVERTRAG As CALTEZO.KVERTRAG) As CALTEZO.KVERTRAG
        ' Chr(34) is the double quote and Chr(39) the single quote. For example, the text Haus "A"
        ' becomes Haus 'A'.
        mKVERTRAG.KVKvertragsart = Replace(mKVERTRAG.KVKvertragsart, Chr(34), Chr(39))
        mKVERTRAG.KVKzpname = Replace(mKVERTRAG.KVKzpname, Chr(34), Chr(39))
        mKVERTRAG.KVKsteuertyp = Replace(mKVERTRAG.KVKsteuertyp, Chr(34), Chr(39))
        mKVERTRAG.KVKbesonderes = Replace(mKVERTRAG.KVKbesonderes, Chr(34), Chr(39))
        mKVERTRAG.KVKletztzahltermin = Replace(mKVERTRAG.KVKletztzahltermin, Chr(34), Chr(39))
        mKVERTRAG.KVKthbank = Replace(mKVERTRAG.KVKthbank, Chr(34), Chr(39))
        mKVERTRAG.KVKthbankbez = Replace(mKVERTRAG.KVKthbankbez, Chr(34), Chr(39))
        mKVERTRAG.KVKthbic = Replace(mKVERTRAG.KVKthbic, Chr(34), Chr(39))
        mKVERTRAG.KVKthiban = Replace(mKVERTRAG.KVKthiban, Chr(34), Chr(39))
        mKVERTRAG.KVKthkonto = Replace(mKVERTRAG.KVKthkonto, Chr(34), Chr(39))
        mKVERTRAG.KVKthkontobez = Replace(mKVERTRAG.KVKthkontobez, Chr(34), Chr(39))

        mKVERTRAG.KVKstatus = Replace(mKVERTRAG.KVKstatus, Chr(34), Chr(39))
        ' Both callers have already set KVKloek to "*" or a space, so this line finds no double
        ' quote there.
        mKVERTRAG.KVKloek = Replace(mKVERTRAG.KVKloek, Chr(34), Chr(39))
        ' Update and Insert bind gWinUser instead of KVKaeuser, so this replacement only changes
        ' the object. The replaced KVKeruser is written back by Update.
        mKVERTRAG.KVKaeuser = Replace(mKVERTRAG.KVKaeuser, Chr(34), Chr(39))
        mKVERTRAG.KVKeruser = Replace(mKVERTRAG.KVKeruser, Chr(34), Chr(39))
        mKVERTRAG.KVKbezeichnung = Replace(mKVERTRAG.KVKbezeichnung, Chr(34), Chr(39))
        mKVERTRAG.KVKbemerkungen = Replace(mKVERTRAG.KVKbemerkungen, Chr(34), Chr(39))
        mKVERTRAG.KVKglvertrag = Replace(mKVERTRAG.KVKglvertrag, Chr(34), Chr(39))
        mKVERTRAG.KVKglrecht = Replace(mKVERTRAG.KVKglrecht, Chr(34), Chr(39))
        mKVERTRAG.KVKkunde = Replace(mKVERTRAG.KVKkunde, Chr(34), Chr(39))

        mKVERTRAG.KVKobjadresse = Replace(mKVERTRAG.KVKobjadresse, Chr(34), Chr(39))
        mKVERTRAG.KVKkonto = Replace(mKVERTRAG.KVKkonto, Chr(34), Chr(39))

        ' Pfandurkunde muss geändert werden, sonst Problem mit INSERT
        mKVERTRAG.KVKTHaktenzahl = Replace(mKVERTRAG.KVKTHaktenzahl, Chr(34), Chr(39))
        mKVERTRAG.KVKTHpfandurkunde = Replace(mKVERTRAG.KVKTHpfandurkunde, Chr(34), Chr(39))
        mKVERTRAG.KVKTHsonder = Replace(mKVERTRAG.KVKTHsonder, Chr(34), Chr(39))
        mKVERTRAG.KVKTHtbzahl = Replace(mKVERTRAG.KVKTHtbzahl, Chr(34), Chr(39))
        ' Returns the same instance it was given, already changed.
        Return mKVERTRAG
    End Function
    Private Shared Sub AddPar(ByVal cmd As OleDb.OleDbCommand, ByVal Value As String)
        ' A Nothing text is bound as an empty string, so these columns receive "" rather than a
        ' missing value.
        If Value Is Nothing Then Value = ""
        ' The names run @p0, @p1 and so on, taken from the current count, so each call gets a
        ' distinct name. OleDb still binds by position, which is why the order of the calls
        ' matters.
        cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, Value)
    End Sub
    ''' <summary>
    ''' Counts all contracts of one project, including those with KVKloek set. COUNT(*) always
    ''' yields one row, with 0 when there are none. After an error the message is shown and 0 is
    ''' returned as well, so the caller cannot tell the two cases apart.
    ''' </summary>
    Shared Function Sum_KVERTRAG(ByVal nProjektnr As Long) As Long
        On Error GoTo err_ProjektFilter
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim strSql As String
        ' For example, a project with three contract rows yields one row with Anzahl 3, and a
        ' project number without rows yields Anzahl 0.
        strSql = "SELECT count(*) as Anzahl from KVERTRAG WHERE KVKprojektnr = " & nProjektnr
        cmd = New OleDb.OleDbCommand(strSql, gCnn)
        dr = cmd.ExecuteReader()
        ' Moves to the single result row before its column is read.
        dr.Read()
        If dr.HasRows Then
            ' The aliased count column, converted to Long through CheckDBNull.
            Sum_KVERTRAG = CheckDBNull(dr.Item("Anzahl"), enumObjectType.TypeLong)
        Else
            Sum_KVERTRAG = 0
        End If
        dr.Close()
        Exit Function
err_ProjektFilter:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in Sum_KVERTRAG")
        ' Closes the reader only if it was opened before the error.
        If dr IsNot Nothing Then dr.Close()
        Sum_KVERTRAG = 0
    End Function

    ''' <summary>
    ''' Changing this on a loaded object makes Update, Delete and the partial updates act on the row
    ''' with the new number. Update's concurrency check then reads that row as well.
    ''' </summary>
    Public Property KVKvertragsnr() As Long
        Get
            KVKvertragsnr = mKVKvertragsnr
        End Get
        Set(ByVal Value As Long)
            mKVKvertragsnr = Value
        End Set
    End Property

    ''' <summary>
    ''' Joined to ADRESSE.ADadnr by Read_KVERTRAG and GetF_Käufer. The matching ADsube arrives in
    ''' _ADsube and as the first line of GetF_Käufer.
    ''' </summary>
    Public Property KVKadnr() As Long
        Get
            KVKadnr = mKVKadnr
        End Get
        Set(ByVal Value As Long)
            mKVKadnr = Value
        End Set
    End Property
    Public Property KVKadnr2() As Long
        Get
            KVKadnr2 = mKVKadnr2
        End Get
        Set(ByVal Value As Long)
            mKVKadnr2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Joined only by Read_KVERTRAG, whose AD3sube column fills _ADsube3. GetF_Käufer ignores it.
    ''' </summary>
    Public Property KVKadnr3() As Long
        Get
            KVKadnr3 = mKVKadnr3
        End Get
        Set(ByVal Value As Long)
            mKVKadnr3 = Value
        End Set
    End Property

    Public Property KVKvertragsart() As String
        Get
            KVKvertragsart = mKVKvertragsart
        End Get
        Set(ByVal Value As String)
            mKVKvertragsart = Value
        End Set
    End Property

    Public Property KVKdatum() As Date
        Get
            KVKdatum = mKVKdatum
        End Get
        Set(ByVal Value As Date)
            mKVKdatum = Value
        End Set
    End Property

    Public Property KVKvorlagenr() As Long
        Get
            KVKvorlagenr = mKVKvorlagenr
        End Get
        Set(ByVal Value As Long)
            mKVKvorlagenr = Value
        End Set
    End Property

    Public Property KVKzpname() As String
        Get
            KVKzpname = mKVKzpname
        End Get
        Set(ByVal Value As String)
            mKVKzpname = Value
        End Set
    End Property

    Public Property KVKsteuertyp() As String
        Get
            KVKsteuertyp = mKVKsteuertyp
        End Get
        Set(ByVal Value As String)
            mKVKsteuertyp = Value
        End Set
    End Property

    Public Property KVKwbf() As String
        Get
            KVKwbf = mKVKwbf
        End Get
        Set(ByVal Value As String)
            mKVKwbf = Value
        End Set
    End Property

    ''' <summary>
    ''' Decimal on both sides, so no Double conversion applies, unlike KVKnetto.
    ''' </summary>
    Public Property KVKmwstproz() As Decimal
        Get
            KVKmwstproz = mKVKmwstproz
        End Get
        Set(ByVal Value As Decimal)
            mKVKmwstproz = Value
        End Set
    End Property

    Public Property KVKbesonderes() As String
        Get
            KVKbesonderes = mKVKbesonderes
        End Get
        Set(ByVal Value As String)
            mKVKbesonderes = Value
        End Set
    End Property

    ''' <summary>
    ''' Besides Update and Insert, Update_KVERTRAG_Summen writes this text, and Replace_Az changes
    ''' its quotes only on the Update and Insert paths.
    ''' </summary>
    Public Property KVKletztzahltermin() As String
        Get
            KVKletztzahltermin = mKVKletztzahltermin
        End Get
        Set(ByVal Value As String)
            mKVKletztzahltermin = Value
        End Set
    End Property

    ''' <summary>
    ''' Besides Update and Insert, Update_KVERTRAG_GF writes this number, embedded between gAZ
    ''' marks.
    ''' </summary>
    Public Property KVKvvgfnummer() As Long
        Get
            KVKvvgfnummer = mKVKvvgfnummer
        End Get
        Set(ByVal Value As Long)
            mKVKvvgfnummer = Value
        End Set
    End Property
    Public Property KVKvvgfnrpos() As Long
        Get
            KVKvvgfnrpos = mKVKvvgfnrpos
        End Get
        Set(ByVal Value As Long)
            mKVKvvgfnrpos = Value
        End Set
    End Property
    Public Property KVKkvgfnummer() As Long
        Get
            KVKkvgfnummer = mKVKkvgfnummer
        End Get
        Set(ByVal Value As Long)
            mKVKkvgfnummer = Value
        End Set
    End Property

    Public Property KVKkvgfnrpos() As Long
        Get
            KVKkvgfnrpos = mKVKkvgfnrpos
        End Get
        Set(ByVal Value As Long)
            mKVKkvgfnrpos = Value
        End Set
    End Property

    Public Property KVKthbankbez() As String
        Get
            KVKthbankbez = mKVKthbankbez
        End Get
        Set(ByVal Value As String)
            mKVKthbankbez = Value
        End Set
    End Property

    Public Property KVKthbank() As String
        Get
            KVKthbank = mKVKthbank
        End Get
        Set(ByVal Value As String)
            mKVKthbank = Value
        End Set
    End Property

    Public Property KVKthbic() As String
        Get
            KVKthbic = mKVKthbic
        End Get
        Set(ByVal Value As String)
            mKVKthbic = Value
        End Set
    End Property

    Public Property KVKthiban() As String
        Get
            KVKthiban = mKVKthiban
        End Get
        Set(ByVal Value As String)
            mKVKthiban = Value
        End Set
    End Property

    Public Property KVKthkonto() As String
        Get
            KVKthkonto = mKVKthkonto
        End Get
        Set(ByVal Value As String)
            mKVKthkonto = Value
        End Set
    End Property

    Public Property KVKthkontobez() As String
        Get
            KVKthkontobez = mKVKthkontobez
        End Get
        Set(ByVal Value As String)
            mKVKthkontobez = Value
        End Set
    End Property

    ''' <summary>
    ''' This project number links Read_KVERTRAG to PROJEKT and is the filter Sum_KVERTRAG counts by.
    ''' </summary>
    Public Property KVKprojektnr() As Long
        Get
            KVKprojektnr = mKVKprojektnr
        End Get
        Set(ByVal Value As Long)
            mKVKprojektnr = Value
        End Set
    End Property
    Public Property KVKstatus() As String
        Get
            KVKstatus = mKVKstatus
        End Get
        Set(ByVal Value As String)
            mKVKstatus = Value
        End Set
    End Property
    Public Property KVKstatusIR() As Long
        Get
            KVKstatusIR = mKVKstatusIR
        End Get
        Set(ByVal Value As Long)
            mKVKstatusIR = Value
        End Set
    End Property
    Public Property KVKunterschrift() As Date
        Get
            KVKunterschrift = mKVKunterschrift
        End Get
        Set(ByVal Value As Date)
            mKVKunterschrift = Value
        End Set
    End Property
    Public Property KVKpar40ra() As Date
        Get
            KVKpar40ra = mKVKpar40ra
        End Get
        Set(ByVal Value As Date)
            mKVKpar40ra = Value
        End Set
    End Property
    Public Property KVKgrundbuch() As Date
        Get
            KVKgrundbuch = mKVKgrundbuch
        End Get
        Set(ByVal Value As Date)
            mKVKgrundbuch = Value
        End Set
    End Property
    Public Property KVKuebergabe() As Date
        Get
            KVKuebergabe = mKVKuebergabe
        End Get
        Set(ByVal Value As Date)
            mKVKuebergabe = Value
        End Set
    End Property
    Public Property KVKbezeichnung() As String
        Get
            KVKbezeichnung = mKVKbezeichnung
        End Get
        Set(ByVal Value As String)
            mKVKbezeichnung = Value
        End Set
    End Property
    Public Property KVKbemerkungen() As String
        Get
            KVKbemerkungen = mKVKbemerkungen
        End Get
        Set(ByVal Value As String)
            mKVKbemerkungen = Value
        End Set
    End Property
    Public Property KVKglvertrag() As String
        Get
            KVKglvertrag = mKVKglvertrag
        End Get
        Set(ByVal Value As String)
            mKVKglvertrag = Value
        End Set
    End Property
    Public Property KVKglrecht() As String
        Get
            KVKglrecht = mKVKglrecht
        End Get
        Set(ByVal Value As String)
            mKVKglrecht = Value
        End Set
    End Property
    Public Property KVKkunde() As String
        Get
            KVKkunde = mKVKkunde
        End Get
        Set(ByVal Value As String)
            mKVKkunde = Value
        End Set
    End Property

    Public Property KVKrabatt() As Decimal
        Get
            KVKrabatt = mKVKrabatt
        End Get
        Set(ByVal Value As Decimal)
            mKVKrabatt = Value
        End Set
    End Property
    Public Property KVKskonto() As Decimal
        Get
            KVKskonto = mKVKskonto
        End Get
        Set(ByVal Value As Decimal)
            mKVKskonto = Value
        End Set
    End Property

    Public Property KVKskontotage() As Long
        Get
            KVKskontotage = mKVKskontotage
        End Get
        Set(ByVal Value As Long)
            mKVKskontotage = Value
        End Set
    End Property

    Public Property KVKzahlziel() As Long
        Get
            KVKzahlziel = mKVKzahlziel
        End Get
        Set(ByVal Value As Long)
            mKVKzahlziel = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter converts the Double field to Decimal, which keeps at most 15 significant digits.
    ''' For example, 1234567890.1234567 set here reads back as 1234567890.12346. The same holds for
    ''' every Double-backed amount.
    ''' </summary>
    Public Property KVKnetto() As Decimal
        Get
            KVKnetto = mKVKnetto
        End Get
        Set(ByVal Value As Decimal)
            mKVKnetto = Value
        End Set
    End Property
    Public Property KVKmwst() As Decimal
        Get
            KVKmwst = mKVKmwst
        End Get
        Set(ByVal Value As Decimal)
            mKVKmwst = Value
        End Set
    End Property

    Public Property KVKbrutto() As Decimal
        Get
            KVKbrutto = mKVKbrutto
        End Get
        Set(ByVal Value As Decimal)
            mKVKbrutto = Value
        End Set
    End Property

    Public Property KVKnettoMP() As Decimal
        Get
            KVKnettoMP = mKVKnettoMP
        End Get
        Set(ByVal Value As Decimal)
            mKVKnettoMP = Value
        End Set
    End Property
    Public Property KVKmwstMP() As Decimal
        Get
            KVKmwstMP = mKVKmwstMP
        End Get
        Set(ByVal Value As Decimal)
            mKVKmwstMP = Value
        End Set
    End Property

    Public Property KVKbruttoMP() As Decimal
        Get
            KVKbruttoMP = mKVKbruttoMP
        End Get
        Set(ByVal Value As Decimal)
            mKVKbruttoMP = Value
        End Set
    End Property
    Public Property KVKnettoRE() As Decimal
        Get
            KVKnettoRE = mKVKnettoRE
        End Get
        Set(ByVal Value As Decimal)
            mKVKnettoRE = Value
        End Set
    End Property
    Public Property KVKmwstRE() As Decimal
        Get
            KVKmwstRE = mKVKmwstRE
        End Get
        Set(ByVal Value As Decimal)
            mKVKmwstRE = Value
        End Set
    End Property

    Public Property KVKbruttoRE() As Decimal
        Get
            KVKbruttoRE = mKVKbruttoRE
        End Get
        Set(ByVal Value As Decimal)
            mKVKbruttoRE = Value
        End Set
    End Property
    ''' <summary>
    ''' Update_KVERTRAG, Insert_KVERTRAG and Update_KVERTRAG_Tops shorten this value on the object
    ''' itself when it exceeds 200 characters.
    ''' </summary>
    Public Property KVKtops() As String
        Get
            KVKtops = mKVKtops
        End Get
        Set(ByVal Value As String)
            mKVKtops = Value
        End Set
    End Property
    ''' <summary>
    ''' The property is Integer over a Boolean field. Any non-zero value stores True, and the getter
    ''' returns -1 for True and 0 for False. Update and Insert concatenate this number straight into
    ''' the SQL, so the table receives -1 or 0.
    ''' </summary>
    Public Property KVKunterzeichnet() As Integer
        Get
            KVKunterzeichnet = mKVKunterzeichnet
        End Get
        Set(ByVal Value As Integer)
            mKVKunterzeichnet = Value
        End Set
    End Property
    Public Property KVKzinssatz() As Decimal
        Get
            KVKzinssatz = mKVKzinssatz
        End Get
        Set(ByVal Value As Decimal)
            mKVKzinssatz = Value
        End Set
    End Property
    Public Property KVKzinsdatum() As Date
        Get
            KVKzinsdatum = mKVKzinsdatum
        End Get
        Set(ByVal Value As Date)
            mKVKzinsdatum = Value
        End Set
    End Property
    ''' <summary>
    ''' Written by Update, Insert and Update_KVERTRAG_Tops. Replace_Az does not touch it, so its
    ''' double quotes are stored as they are.
    ''' </summary>
    Public Property KVKbaulos() As String
        Get
            KVKbaulos = mKVKbaulos
        End Get
        Set(ByVal Value As String)
            mKVKbaulos = Value
        End Set
    End Property
    Public Property KVKobjadresse() As String
        Get
            KVKobjadresse = mKVKobjadresse
        End Get
        Set(ByVal Value As String)
            mKVKobjadresse = Value
        End Set
    End Property
    Public Property KVKgarantie() As String
        Get
            KVKgarantie = mKVKgarantie
        End Get
        Set(ByVal Value As String)
            mKVKgarantie = Value
        End Set
    End Property
    Public Property KVKgueterstand() As String
        Get
            KVKgueterstand = mKVKgueterstand
        End Get
        Set(ByVal Value As String)
            mKVKgueterstand = Value
        End Set
    End Property
    Public Property KVKfreikonv() As String
        Get
            KVKfreikonv = mKVKfreikonv
        End Get
        Set(ByVal Value As String)
            mKVKfreikonv = Value
        End Set
    End Property

    ''' <summary>
    ''' The only column that Update_KVERTRAG_GU_Topstatus writes.
    ''' </summary>
    Public Property KVKtopstatus() As String
        Get
            KVKtopstatus = mKVKtopstatus
        End Get
        Set(ByVal Value As String)
            mKVKtopstatus = Value
        End Set
    End Property
    Public Property KVKverkaeufer() As String
        Get
            KVKverkaeufer = mKVKverkaeufer
        End Get
        Set(ByVal Value As String)
            mKVKverkaeufer = Value
        End Set
    End Property
    ''' <summary>
    ''' The last value bound by Update_KVERTRAG_THfelder, and one of the four KVKTH texts that
    ''' Replace_Az changes.
    ''' </summary>
    Public Property KVKTHtbzahl() As String
        Get
            KVKTHtbzahl = mKVKTHtbzahl
        End Get
        Set(ByVal Value As String)
            mKVKTHtbzahl = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first buyer's ADSUBE, followed by a line break and the second buyer's when that
    ''' is not empty. For example, "A" and "B" give "A" &amp; vbCrLf &amp; "B", and "A" with no
    ''' second buyer gives "A". KVKadnr3 is not part of the result.
    ''' </summary>
    Public Shared Function GetF_Käufer(ByVal nKVKvertragsnr As Long) As String
        On Error GoTo err_GetF_Käufer
        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim strSql As String
        ' Two LEFT JOINs keep the contract row when one or both addresses are missing, and ADSUBE1
        ' and ADSUBE2 are the aliases read below.
        strSql = "Select A1.ADSUBE as ADSUBE1, A2.ADSUBE as ADSUBE2 " _
                & " from ((KVERTRAG left JOIN ADRESSE as A1 on KVERTRAG.KVKadnr = A1.ADadnr)" _
                & "         left JOIN ADRESSE as A2 on KVERTRAG.KVKadnr2 = A2.ADadnr) " _
                & " WHERE KVKvertragsnr = " & nKVKvertragsnr & ";"
        cmd = New OleDb.OleDbCommand(strSql, gCnn)
        dr = cmd.ExecuteReader()
        ' The loop body runs for the first row only and then exits. Without a row the function
        ' keeps its default of Nothing.
        Do While dr.Read()
            GetF_Käufer = CheckDBNull(dr.Item("ADSUBE1"), enumObjectType.TypeString)
            ' Len of Nothing or of an empty string is 0, so a missing second address adds no line
            ' break.
            If Len(CheckDBNull(dr.Item("ADSUBE2"), enumObjectType.TypeString)) > 0 Then GetF_Käufer = GetF_Käufer & vbCrLf _
                & CheckDBNull(dr.Item("ADSUBE2"), enumObjectType.TypeString)
            Exit Do
        Loop
        dr.Close()
        Exit Function
err_GetF_Käufer:
        MsgBox(Err.Number & " " & Err.Description, vbCritical, "Fehler in GetF_Käufer")
        ' Closes the reader only when ExecuteReader had assigned it.
        If dr IsNot Nothing Then dr.Close()
        ' Errors also give Nothing, as a missing contract does, but only errors show a message.
        GetF_Käufer = Nothing
        Exit Function
    End Function

    ''' <summary>
    ''' Any value other than "*" set here is turned into a single space by the next Insert or
    ''' Update.
    ''' </summary>
    Public Property KVKloek() As String
        Get
            KVKloek = mKVKloek
        End Get
        Set(ByVal Value As String)
            mKVKloek = Value
        End Set
    End Property
    ''' <summary>
    ''' Insert also leaves this at its earlier value, although it stores Now as the new row's stamp.
    ''' </summary>
    Public Property KVKaeda() As Date
        Get
            KVKaeda = mKVKaeda
        End Get
        Set(ByVal Value As Date)
            mKVKaeda = Value
        End Set
    End Property
    ''' <summary>
    ''' Never written from the object: every write of KVKaeuser uses gWinUser.
    ''' </summary>
    Public Property KVKaeuser() As String
        Get
            KVKaeuser = mKVKaeuser
        End Get
        Set(ByVal Value As String)
            mKVKaeuser = Value
        End Set
    End Property
    ''' <summary>
    ''' Ignored by Insert, which stores Now, and written back unchanged by Update.
    ''' </summary>
    Public Property KVKerda() As Date
        Get
            KVKerda = mKVKerda
        End Get
        Set(ByVal Value As Date)
            mKVKerda = Value
        End Set
    End Property
    Public Property KVKeruser() As String
        Get
            KVKeruser = mKVKeruser
        End Get
        Set(ByVal Value As String)
            mKVKeruser = Value
        End Set
    End Property

    Public Property KVKkonto() As String
        Get
            KVKkonto = mKVKkonto
        End Get
        Set(ByVal Value As String)
            mKVKkonto = Value
        End Set
    End Property
    ''' <summary>
    ''' Written by Insert and Update without quote replacement, and read back by Read_KVERTRAG.
    ''' </summary>
    Public Property KVKchkbefr() As String
        Get
            KVKchkbefr = mKVKchkbefr
        End Get
        Set(ByVal Value As String)
            mKVKchkbefr = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled only by Read_KVERTRAG from the alias AD1sube. No statement in this class writes it.
    ''' </summary>
    Public Property _ADsube() As String
        Get
            _ADsube = m_ADsube
        End Get
        Set(ByVal Value As String)
            m_ADsube = Value
        End Set
    End Property
    Public Property _ADsube2() As String
        Get
            _ADsube2 = m_ADsube2
        End Get
        Set(ByVal Value As String)
            m_ADsube2 = Value
        End Set
    End Property

    Public Property _ADsube3() As String
        Get
            _ADsube3 = m_ADsube3
        End Get
        Set(ByVal Value As String)
            m_ADsube3 = Value
        End Set
    End Property

    ''' <summary>
    ''' Taken only from the ADRESSE row joined on KVKadnr, even when the other two addresses exist.
    ''' </summary>
    Public Property _ADsprache() As String
        Get
            _ADsprache = m_ADsprache
        End Get
        Set(ByVal Value As String)
            m_ADsprache = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled from PROJEKT.PJname through the join on KVKprojektnr.
    ''' </summary>
    Public Property _PJname() As String
        Get
            _PJname = m_PJname
        End Get
        Set(ByVal Value As String)
            m_PJname = Value
        End Set
    End Property
    Public Property _PJkurzzeichen() As String
        Get
            _PJkurzzeichen = m_PJkurzzeichen
        End Get
        Set(ByVal Value As String)
            m_PJkurzzeichen = Value
        End Set
    End Property
    Public Property _PJland() As String
        Get
            _PJland = m_PJland
        End Get
        Set(ByVal Value As String)
            m_PJland = Value
        End Set
    End Property
    Public Property _PJbereich() As String
        Get
            _PJbereich = m_PJbereich
        End Get
        Set(ByVal Value As String)
            m_PJbereich = Value
        End Set
    End Property

    ''' <summary>
    ''' A Double field behind a Decimal property, so the 15-digit limit described at KVKnetto
    ''' applies here too.
    ''' </summary>
    Public Property _ZahlungKunde() As Decimal
        Get
            _ZahlungKunde = m_ZahlungKunde
        End Get
        Set(ByVal Value As Decimal)
            m_ZahlungKunde = Value
        End Set
    End Property
    Public Property _ZahlungKundeNetto() As Decimal
        Get
            _ZahlungKundeNetto = m_ZahlungKundeNetto
        End Get
        Set(ByVal Value As Decimal)
            m_ZahlungKundeNetto = Value
        End Set
    End Property

    Public Property _ZahlungTH() As Decimal
        Get
            _ZahlungTH = m_ZahlungTH
        End Get
        Set(ByVal Value As Decimal)
            m_ZahlungTH = Value
        End Set
    End Property
    Public Property _TopNetto() As Decimal
        Get
            _TopNetto = m_TopNetto
        End Get
        Set(ByVal Value As Decimal)
            m_TopNetto = Value
        End Set
    End Property
    Public Property _TopBrutto() As Decimal
        Get
            _TopBrutto = m_TopBrutto
        End Get
        Set(ByVal Value As Decimal)
            m_TopBrutto = Value
        End Set
    End Property
    Public Property _TopsPar() As String
        Get
            _TopsPar = m_TopsPar
        End Get
        Set(ByVal Value As String)
            m_TopsPar = Value
        End Set
    End Property
    Public Property _Tops() As String
        Get
            _Tops = m_Tops
        End Get
        Set(ByVal Value As String)
            m_Tops = Value
        End Set
    End Property
    Public Property _TopsTGPar() As String
        Get
            _TopsTGPar = m_TopsTGPar
        End Get
        Set(ByVal Value As String)
            m_TopsTGPar = Value
        End Set
    End Property
    Public Property _TopsTG() As String
        Get
            _TopsTG = m_TopsTG
        End Get
        Set(ByVal Value As String)
            m_TopsTG = Value
        End Set
    End Property
    ''' <summary>
    ''' Not in any SQL of this class, so it keeps whatever a caller assigns.
    ''' </summary>
    Public Property _Docs() As Long
        Get
            _Docs = m_Docs
        End Get
        Set(ByVal Value As Long)
            m_Docs = Value
        End Set
    End Property
    Public Property _TMNid() As Long
        Get
            _TMNid = m_TMNid
        End Get
        Set(ByVal Value As Long)
            m_TMNid = Value
        End Set
    End Property
    Public Property _KVKeinbehalt() As Decimal
        Get
            _KVKeinbehalt = m_KVKeinbehalt
        End Get
        Set(ByVal Value As Decimal)
            m_KVKeinbehalt = Value
        End Set
    End Property
    Public Property _HBnetto() As Decimal
        Get
            _HBnetto = m_HBnetto
        End Get
        Set(ByVal Value As Decimal)
            m_HBnetto = Value
        End Set
    End Property
    Public Property _HBbrutto() As Decimal
        Get
            _HBbrutto = m_HBbrutto
        End Get
        Set(ByVal Value As Decimal)
            m_HBbrutto = Value
        End Set
    End Property
    Public Property _BTVGp() As Decimal
        Get
            _BTVGp = m_BTVGp
        End Get
        Set(ByVal Value As Decimal)
            m_BTVGp = Value
        End Set
    End Property
    Public Property _LetzteRechnung() As Date
        Get
            _LetzteRechnung = m_LetzteRechnung
        End Get
        Set(ByVal Value As Date)
            m_LetzteRechnung = Value
        End Set
    End Property
    Public Property _KVPmmxls() As Long
        Get
            _KVPmmxls = m_KVPmmxls
        End Get
        Set(ByVal Value As Long)
            m_KVPmmxls = Value
        End Set
    End Property
    ''' <summary>
    ''' Bound as the 61st value by Insert and Update, and read back as a Long.
    ''' </summary>
    Public Property KVKpauschRG() As Long
        Get
            KVKpauschRG = mKVKpauschRG
        End Get
        Set(ByVal Value As Long)
            mKVKpauschRG = Value
        End Set
    End Property
    Public Property KVKTHaktenzahl() As String
        Get
            KVKTHaktenzahl = mKVKTHaktenzahl
        End Get
        Set(ByVal Value As String)
            mKVKTHaktenzahl = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert writes "0" for this column as a literal and, when gTHpgm is set, sets it to "0" again
    ''' before the trustee update.
    ''' </summary>
    Public Property KVKTHfinanzierung() As String
        Get
            KVKTHfinanzierung = mKVKTHfinanzierung
        End Get
        Set(ByVal Value As String)
            mKVKTHfinanzierung = Value
        End Set
    End Property
    Public Property KVKTHdatanbot() As Date
        Get
            KVKTHdatanbot = mKVKTHdatanbot
        End Get
        Set(ByVal Value As Date)
            mKVKTHdatanbot = Value
        End Set
    End Property

    Public Property KVKTHdatentwurf() As Date
        Get
            KVKTHdatentwurf = mKVKTHdatentwurf
        End Get
        Set(ByVal Value As Date)
            mKVKTHdatentwurf = Value
        End Set
    End Property

    Public Property KVKTHdatvertrag() As Date
        Get
            KVKTHdatvertrag = mKVKTHdatvertrag
        End Get
        Set(ByVal Value As Date)
            mKVKTHdatvertrag = Value
        End Set
    End Property

    ''' <summary>
    ''' Written and read under the column name KVKTHdatRAK.
    ''' </summary>
    Public Property KVKTHdatrak() As Date
        Get
            KVKTHdatrak = mKVKTHdatrak
        End Get
        Set(ByVal Value As Date)
            mKVKTHdatrak = Value
        End Set
    End Property
    Public Property KVKTHtreuhand() As String
        Get
            KVKTHtreuhand = mKVKTHtreuhand
        End Get
        Set(ByVal Value As String)
            mKVKTHtreuhand = Value
        End Set
    End Property
    Public Property KVKTHdattreuhand() As Date
        Get
            KVKTHdattreuhand = mKVKTHdattreuhand
        End Get
        Set(ByVal Value As Date)
            mKVKTHdattreuhand = Value
        End Set
    End Property
    Public Property KVKTHvollmacht() As String
        Get
            KVKTHvollmacht = mKVKTHvollmacht
        End Get
        Set(ByVal Value As String)
            mKVKTHvollmacht = Value
        End Set
    End Property
    Public Property KVKTHpfandurkunde() As String
        Get
            KVKTHpfandurkunde = mKVKTHpfandurkunde
        End Get
        Set(ByVal Value As String)
            mKVKTHpfandurkunde = Value
        End Set
    End Property

    Public Property KVKTHdateingrest() As Date
        Get
            KVKTHdateingrest = mKVKTHdateingrest
        End Get
        Set(ByVal Value As Date)
            mKVKTHdateingrest = Value
        End Set
    End Property
    Public Property KVKTHdateinsw() As Date
        Get
            KVKTHdateinsw = mKVKTHdateinsw
        End Get
        Set(ByVal Value As Date)
            mKVKTHdateinsw = Value
        End Set
    End Property
    Public Property KVKTHauslgv() As String
        Get
            KVKTHauslgv = mKVKTHauslgv
        End Get
        Set(ByVal Value As String)
            mKVKTHauslgv = Value
        End Set
    End Property
    Public Property KVKTHausldatantrag() As Date
        Get
            KVKTHausldatantrag = mKVKTHausldatantrag
        End Get
        Set(ByVal Value As Date)
            mKVKTHausldatantrag = Value
        End Set
    End Property
    Public Property KVKTHausldatbewill() As Date
        Get
            KVKTHausldatbewill = mKVKTHausldatbewill
        End Get
        Set(ByVal Value As Date)
            mKVKTHausldatbewill = Value
        End Set
    End Property
    Public Property KVKTHdatfinonline() As Date
        Get
            KVKTHdatfinonline = mKVKTHdatfinonline
        End Get
        Set(ByVal Value As Date)
            mKVKTHdatfinonline = Value
        End Set
    End Property
    Public Property KVKTHdatgrundbantrag() As Date
        Get
            KVKTHdatgrundbantrag = mKVKTHdatgrundbantrag
        End Get
        Set(ByVal Value As Date)
            mKVKTHdatgrundbantrag = Value
        End Set
    End Property
    Public Property KVKTHdatgrundbzusage() As Date
        Get
            KVKTHdatgrundbzusage = mKVKTHdatgrundbzusage
        End Get
        Set(ByVal Value As Date)
            mKVKTHdatgrundbzusage = Value
        End Set
    End Property
    Public Property KVKTHsplitrate() As String
        Get
            KVKTHsplitrate = mKVKTHsplitrate
        End Get
        Set(ByVal Value As String)
            mKVKTHsplitrate = Value
        End Set
    End Property

    Public Property KVKTHsonder() As String
        Get
            KVKTHsonder = mKVKTHsonder
        End Get
        Set(ByVal Value As String)
            mKVKTHsonder = Value
        End Set
    End Property
    ''' <summary>
    ''' Only the object holds this. No SQL of this class touches it.
    ''' </summary>
    Public Property _FinBank() As String
        Get
            _FinBank = m_FinBank
        End Get
        Set(ByVal Value As String)
            m_FinBank = Value
        End Set
    End Property
    ''' <summary>
    ''' Double-typed, unlike the Decimal KVKTHeigenmittelRE. Insert sets it to 0 before the trustee
    ''' update when gTHpgm is set.
    ''' </summary>
    Public Property KVKTHeigenmittel() As Double
        Get
            KVKTHeigenmittel = mKVKTHeigenmittel
        End Get
        Set(ByVal Value As Double)
            mKVKTHeigenmittel = Value
        End Set
    End Property
    ''' <summary>
    ''' Insert resets this to 0 together with KVKTHeigenmittel, and both pass through StrFld.
    ''' </summary>
    Public Property KVKTHeigenmittelRE() As Decimal
        Get
            KVKTHeigenmittelRE = mKVKTHeigenmittelRE
        End Get
        Set(ByVal Value As Decimal)
            mKVKTHeigenmittelRE = Value
        End Set
    End Property

End Class
