' Removes double quotation marks from the text fields of an address object the caller passes in,
' changing that object in place and returning the same instance. Most fields get each double quote
' replaced by an apostrophe. Four fields instead have double quotes deleted and their apostrophes
' doubled. The phone, fax, SIP, mobile and ADdgnr fields are also trimmed. The argument is typed
' Object, so every property access is late-bound and resolved at run time, and the instance the
' method is called on is neither read nor changed.
Partial Public Class ADRESSE

    ''' <summary>
    ''' Ersetzt alle bekannten "Fremd"-Zeichen mit guten Deutzchen
    ''' </summary>
    Public Function Replace_Az(mADRESSE As Object) As ADRESSE

        ' Chr(34) is the double quote and Chr(39) the apostrophe, so Bad "Neu" becomes Bad 'Neu';
        ' apostrophes already present stay single in these fields.
        mADRESSE.ADadtype = Replace(mADRESSE.ADadtype, Chr(34), Chr(39))
        mADRESSE.ADanrede = Replace(mADRESSE.ADanrede, Chr(34), Chr(39))
        ' ADbriefa is handled in two steps: quotes are deleted here, then each apostrophe is
        ' doubled on the next line, so Sehr "geehrter" O'Neil becomes Sehr geehrter O''Neil.
        mADRESSE.ADbriefa = Replace(mADRESSE.ADbriefa, Chr(34), "")
        mADRESSE.ADbriefa = Replace(mADRESSE.ADbriefa, "'", "''")
        mADRESSE.ADtitel = Replace(mADRESSE.ADtitel, Chr(34), Chr(39))
        ' ADznf1, ADvnf2 and ADsube follow the same delete-then-double rule as ADbriefa, with all
        ' three deletions done before the doubling lines.
        mADRESSE.ADznf1 = Replace(mADRESSE.ADznf1, Chr(34), "")
        mADRESSE.ADvnf2 = Replace(mADRESSE.ADvnf2, Chr(34), "")
        mADRESSE.ADsube = Replace(mADRESSE.ADsube, Chr(34), "")
        mADRESSE.ADznf1 = Replace(mADRESSE.ADznf1, "'", "''")
        mADRESSE.ADvnf2 = Replace(mADRESSE.ADvnf2, "'", "''")
        mADRESSE.ADsube = Replace(mADRESSE.ADsube, "'", "''")
        mADRESSE.ADstrasse = Replace(mADRESSE.ADstrasse, Chr(34), Chr(39))
        mADRESSE.ADstrobjekt = Replace(mADRESSE.ADstrobjekt, Chr(34), Chr(39))
        mADRESSE.ADland = Replace(mADRESSE.ADland, Chr(34), Chr(39))
        mADRESSE.ADplz = Replace(mADRESSE.ADplz, Chr(34), Chr(39))
        mADRESSE.ADort = Replace(mADRESSE.ADort, Chr(34), Chr(39))
        mADRESSE.ADzuskennz = Replace(mADRESSE.ADzuskennz, Chr(34), Chr(39))
        mADRESSE.ADledname = Replace(mADRESSE.ADledname, Chr(34), Chr(39))
        mADRESSE.ADberuf = Replace(mADRESSE.ADberuf, Chr(34), Chr(39))
        ' Trim runs after the replacement and strips leading and trailing spaces only, so " 0711
        ' 123 " becomes "0711 123".
        mADRESSE.ADtelp = Trim(Replace(mADRESSE.ADtelp, Chr(34), Chr(39)))
        mADRESSE.ADfaxp = Trim(Replace(mADRESSE.ADfaxp, Chr(34), Chr(39)))
        mADRESSE.ADtelf = Trim(Replace(mADRESSE.ADtelf, Chr(34), Chr(39)))
        mADRESSE.ADfaxf = Trim(Replace(mADRESSE.ADfaxf, Chr(34), Chr(39)))
        mADRESSE.ADsipnr = Trim(Replace(mADRESSE.ADsipnr, Chr(34), Chr(39)))
        mADRESSE.ADmobil1 = Trim(Replace(mADRESSE.ADmobil1, Chr(34), Chr(39)))
        mADRESSE.ADmobil2 = Trim(Replace(mADRESSE.ADmobil2, Chr(34), Chr(39)))
        mADRESSE.ADfamstand = Replace(mADRESSE.ADfamstand, Chr(34), Chr(39))
        mADRESSE.ADstaatsb = Replace(mADRESSE.ADstaatsb, Chr(34), Chr(39))
        mADRESSE.ADemail = Replace(mADRESSE.ADemail, Chr(34), Chr(39))
        mADRESSE.ADinternet = Replace(mADRESSE.ADinternet, Chr(34), Chr(39))
        mADRESSE.ADbemerkung = Replace(mADRESSE.ADbemerkung, Chr(34), Chr(39))
        mADRESSE.ADbankblz = Replace(mADRESSE.ADbankblz, Chr(34), Chr(39))
        mADRESSE.ADbank = Replace(mADRESSE.ADbank, Chr(34), Chr(39))
        mADRESSE.ADbankbic = Replace(mADRESSE.ADbankbic, Chr(34), Chr(39))
        mADRESSE.ADbankkonto = Replace(mADRESSE.ADbankkonto, Chr(34), Chr(39))
        mADRESSE.ADbankiban = Replace(mADRESSE.ADbankiban, Chr(34), Chr(39))
        mADRESSE.ADfinummer = Replace(mADRESSE.ADfinummer, Chr(34), Chr(39))
        mADRESSE.ADuid = Replace(mADRESSE.ADuid, Chr(34), Chr(39))
        mADRESSE.ADquelle = Replace(mADRESSE.ADquelle, Chr(34), Chr(39))
        mADRESSE.ADfunktion = Replace(mADRESSE.ADfunktion, Chr(34), Chr(39))
        mADRESSE.ADxid = Replace(mADRESSE.ADxid, Chr(34), Chr(39))
        mADRESSE.ADxname = Replace(mADRESSE.ADxname, Chr(34), Chr(39))
        mADRESSE.ADkonto = Replace(mADRESSE.ADkonto, Chr(34), Chr(39))
        mADRESSE.ADkontoDeb = Replace(mADRESSE.ADkontoDeb, Chr(34), Chr(39))
        mADRESSE.ADdgnr = Trim(Replace(mADRESSE.ADdgnr, Chr(34), Chr(39)))
        mADRESSE.ADloek = Replace(mADRESSE.ADloek, Chr(34), Chr(39))
        mADRESSE.ADzustaendig = Replace(mADRESSE.ADzustaendig, Chr(34), Chr(39))
        mADRESSE.ADdoklink = Replace(mADRESSE.ADdoklink, Chr(34), Chr(39))
        mADRESSE.ADaeuser = Replace(mADRESSE.ADaeuser, Chr(34), Chr(39))
        mADRESSE.ADeruser = Replace(mADRESSE.ADeruser, Chr(34), Chr(39))
        mADRESSE.ADgebort = Replace(mADRESSE.ADgebort, Chr(34), Chr(39))
        mADRESSE.ADsvnr = Replace(mADRESSE.ADsvnr, Chr(34), Chr(39))
        ' Returns the argument itself, converted from Object to ADRESSE at run time; callers see
        ' the changes on the passed object even if they ignore the return value.
        Return mADRESSE
    End Function

End Class
