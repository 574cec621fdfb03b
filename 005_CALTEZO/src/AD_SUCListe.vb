Imports GCON
Imports GCON.syKonstanten
Imports GCON.syFunktionen

Public Class AD_SUCListe
    ''' <summary>
    ''' Holds the rows of the last load, keyed by a running Long index that starts at 1 in read
    ''' order, so keys also give the order of the rows.
    ''' </summary>
    Private lstAD_SUC As New SortedList

    ''' <summary>
    ''' Runs one query and fills the list with one AD_SUC object per result row; gSQLlimit is placed
    ''' right after SELECT and gSQLwhere after the FROM clause, so the caller supplies both as raw
    ''' SQL text.
    ''' </summary>
    Public Sub Load_AD_SUC_Liste(ByVal gSQLlimit As String, ByVal gSQLwhere As String)
        Dim vCmd As OleDb.OleDbCommand
        Dim vReader As OleDb.OleDbDataReader
        Dim vAD_SUC As AD_SUC
        Dim vIndex As Long


        Dim vSQLstring As String

        ' Clearing first means the list only ever shows the latest load, even when that load fails
        ' partway.
        lstAD_SUC.Clear()


        ' From here on, any runtime error jumps to the Fehler label instead of raising to the
        ' caller.
        On Error GoTo Fehler


        ' Both joins are LEFT joins, so every AD_SUC row is returned even without a matching
        ' ADRESSE row. The second copy of ADRESSE (AD1) is the address whose ADadnr equals
        ' ADRESSE.ADfadnr. Its columns are renamed with an AD1 prefix so they do not clash with
        ' the ADRESSE.* columns of the same name.
        vSQLstring = "SELECT " & gSQLlimit & " AD_SUC.*, ADRESSE.*, AD1.ADsube as AD1sube, AD1.ADtelf as AD1telf, AD1.ADfaxf as AD1faxf, AD1.ADmobil2 as AD1mobil2, AD1.ADemail as AD1email, AD1.ADstrasse as AD1strasse, AD1.ADland as AD1land, AD1.ADplz as AD1plz, AD1.ADort as AD1ort" & _
                     " FROM (AD_SUC LEFT JOIN ADRESSE on AD_SUC.ADSadnr = ADRESSE.ADadnr) LEFT JOIN ADRESSE as AD1 ON ADRESSE.ADfadnr = AD1.ADadnr " & gSQLwhere

        vCmd = New OleDb.OleDbCommand(vSQLstring, syKonstanten.gCnn)
        vReader = vCmd.ExecuteReader
        While vReader.Read()
            ' vIndex starts at the Long default of 0, so three rows get the keys 1, 2 and 3.
            vIndex += 1

            vAD_SUC = New AD_SUC

            ' Each column is read by name through CheckDBNull with the type of the target field.
            ' Any column name missing from the result set raises an error and ends the load at
            ' this row.
            vAD_SUC.ADSbenutzer = CheckDBNull(vReader("ADSbenutzer"), enumObjectType._String)
            vAD_SUC.ADSadnr = CheckDBNull(vReader("ADSadnr"), enumObjectType._Long_)
            vAD_SUC.ADadnr = CheckDBNull(vReader("ADadnr"), enumObjectType._Long_)
            vAD_SUC.ADadtype = CheckDBNull(vReader("ADadtype"), enumObjectType._String)
            vAD_SUC.ADanrede = CheckDBNull(vReader("ADanrede"), enumObjectType._String)
            vAD_SUC.ADtitel = CheckDBNull(vReader("ADtitel"), enumObjectType._String)
            vAD_SUC.ADznf1 = CheckDBNull(vReader("ADznf1"), enumObjectType._String)
            vAD_SUC.ADvnf2 = CheckDBNull(vReader("ADvnf2"), enumObjectType._String)
            vAD_SUC.ADsube = CheckDBNull(vReader("ADsube"), enumObjectType._String)
            vAD_SUC.ADstrasse = CheckDBNull(vReader("ADstrasse"), enumObjectType._String)
            vAD_SUC.ADstrobjekt = CheckDBNull(vReader("ADstrobjekt"), enumObjectType._String)
            vAD_SUC.ADland = CheckDBNull(vReader("ADland"), enumObjectType._String)
            vAD_SUC.ADplz = CheckDBNull(vReader("ADplz"), enumObjectType._String)
            vAD_SUC.ADort = CheckDBNull(vReader("ADort"), enumObjectType._String)
            vAD_SUC.ADzuskennz = CheckDBNull(vReader("ADzuskennz"), enumObjectType._String)
            vAD_SUC.ADnomail = CheckDBNull(vReader("ADnomail"), enumObjectType._Boolean_)
            vAD_SUC.ADledname = CheckDBNull(vReader("ADledname"), enumObjectType._String)
            vAD_SUC.ADberuf = CheckDBNull(vReader("ADberuf"), enumObjectType._String)
            vAD_SUC.ADtelp = CheckDBNull(vReader("ADtelp"), enumObjectType._String)
            vAD_SUC.ADfaxp = CheckDBNull(vReader("ADfaxp"), enumObjectType._String)
            vAD_SUC.ADtelf = CheckDBNull(vReader("ADtelf"), enumObjectType._String)
            vAD_SUC.ADfaxf = CheckDBNull(vReader("ADfaxf"), enumObjectType._String)
            vAD_SUC.ADsipnr = CheckDBNull(vReader("ADsipnr"), enumObjectType._String)
            vAD_SUC.ADmobil1 = CheckDBNull(vReader("ADmobil1"), enumObjectType._String)
            vAD_SUC.ADmobil2 = CheckDBNull(vReader("ADmobil2"), enumObjectType._String)
            vAD_SUC.ADgebdatum = CheckDBNull(vReader("ADgebdatum"), enumObjectType._Date_)
            vAD_SUC.ADfamstand = CheckDBNull(vReader("ADfamstand"), enumObjectType._String)
            vAD_SUC.ADstaatsb = CheckDBNull(vReader("ADstaatsb"), enumObjectType._String)
            vAD_SUC.ADemail = CheckDBNull(vReader("ADemail"), enumObjectType._String)
            vAD_SUC.ADinternet = CheckDBNull(vReader("ADinternet"), enumObjectType._String)
            vAD_SUC.ADfadnr = CheckDBNull(vReader("ADfadnr"), enumObjectType._Long_)
            vAD_SUC.ADbemerkung = CheckDBNull(vReader("ADbemerkung"), enumObjectType._String)
            vAD_SUC.ADfoto = CheckDBNull(vReader("ADfoto"), enumObjectType._Long_)
            vAD_SUC.ADbankblz = CheckDBNull(vReader("ADbankblz"), enumObjectType._String)
            vAD_SUC.ADbank = CheckDBNull(vReader("ADbank"), enumObjectType._String)
            vAD_SUC.ADbankbic = CheckDBNull(vReader("ADbankbic"), enumObjectType._String)
            vAD_SUC.ADbankkonto = CheckDBNull(vReader("ADbankkonto"), enumObjectType._String)
            vAD_SUC.ADbankiban = CheckDBNull(vReader("ADbankiban"), enumObjectType._String)
            vAD_SUC.ADfinummer = CheckDBNull(vReader("ADfinummer"), enumObjectType._String)
            vAD_SUC.ADuid = CheckDBNull(vReader("ADuid"), enumObjectType._String)
            vAD_SUC.ADquelle = CheckDBNull(vReader("ADquelle"), enumObjectType._String)
            vAD_SUC.ADfunktion = CheckDBNull(vReader("ADfunktion"), enumObjectType._String)
            vAD_SUC.ADxid = CheckDBNull(vReader("ADxid"), enumObjectType._String)
            vAD_SUC.ADxname = CheckDBNull(vReader("ADxname"), enumObjectType._String)
            vAD_SUC.ADolkentryid = CheckDBNull(vReader("ADolkentryid"), enumObjectType._String)
            vAD_SUC.ADloek = CheckDBNull(vReader("ADloek"), enumObjectType._String)
            vAD_SUC.ADaeda = CheckDBNull(vReader("ADaeda"), enumObjectType._Date_)
            vAD_SUC.ADaeuser = CheckDBNull(vReader("ADaeuser"), enumObjectType._String)
            vAD_SUC.ADerda = CheckDBNull(vReader("ADerda"), enumObjectType._Date_)
            vAD_SUC.ADeruser = CheckDBNull(vReader("ADeruser"), enumObjectType._String)
            vAD_SUC.ADzustaendig = CheckDBNull(vReader("ADzustaendig"), enumObjectType._String)
            ' The underscore fields take the AD1-aliased columns, that is, data of the address
            ' reached through ADfadnr. When no such address exists, the left join returns nulls
            ' for these columns.
            vAD_SUC._ADsube = CheckDBNull(vReader("AD1sube"), enumObjectType._String)
            vAD_SUC._ADtelf = CheckDBNull(vReader("AD1telf"), enumObjectType._String)
            vAD_SUC._ADfaxf = CheckDBNull(vReader("AD1faxf"), enumObjectType._String)
            vAD_SUC._ADmobil2 = CheckDBNull(vReader("AD1mobil2"), enumObjectType._String)
            vAD_SUC._ADemail = CheckDBNull(vReader("AD1email"), enumObjectType._String)
            vAD_SUC._ADstrasse = CheckDBNull(vReader("AD1strasse"), enumObjectType._String)
            vAD_SUC._ADland = CheckDBNull(vReader("AD1land"), enumObjectType._String)
            vAD_SUC._ADplz = CheckDBNull(vReader("AD1plz"), enumObjectType._String)
            vAD_SUC._ADort = CheckDBNull(vReader("AD1ort"), enumObjectType._String)


            ' Add only runs after every field is read, so a row that fails partway is not stored.
            lstAD_SUC.Add(vIndex, vAD_SUC)
        End While
        ' The reader is closed before leaving, which frees the connection for the next command on
        ' gCnn.
        vReader.Close()
        Exit Sub

' The error is shown to the user rather than returned. Rows added before the failure stay in the
' list, so Count_AD_SUC can be above zero after a failed load.
Fehler:
        MsgBox(Err.Number & " " & Err.Description, MsgBoxStyle.Critical, "Fehler in Load_AD_SUC")
        If Not vReader Is Nothing Then vReader.Close()

    End Sub

    ''' <summary>
    ''' Looks up by the key given during the load, not by position. For an absent key the SortedList
    ''' indexer returns Nothing, and the Catch also yields Nothing for any other error.
    ''' </summary>
    Public Function Get_AD_SUC(ByVal mIndex As Long) As AD_SUC
        Try
            Get_AD_SUC = lstAD_SUC(mIndex)
        Catch
            Get_AD_SUC = Nothing
        End Try

    End Function

    ''' <summary>
    ''' SortedList.Remove does not throw for an absent key, so this returns True then too. Deleting
    ''' leaves a gap in the keys: after Del_AD_SUC(2) on keys 1 to 3, Count_AD_SUC is 2, while
    ''' Get_AD_SUC(3) still returns the third row.
    ''' </summary>
    Public Function Del_AD_SUC(ByVal mIndex As Long) As Boolean
        Try
            lstAD_SUC.Remove(mIndex)
            Del_AD_SUC = True
        Catch
            Del_AD_SUC = False
        End Try
    End Function

    ''' <summary>
    ''' Returns the number of stored rows, which equals the highest key only while nothing has been
    ''' deleted; the setter ignores any assigned value.
    ''' </summary>
    Public Property Count_AD_SUC() As Long
        Get
            Count_AD_SUC = lstAD_SUC.Count
        End Get
        Set(ByVal Value As Long)

        End Set
    End Property

End Class
